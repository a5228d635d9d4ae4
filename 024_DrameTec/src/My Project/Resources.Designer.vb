Namespace My.Resources

    '''<summary>The project's resources (My Project\Resources.resx).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("DrameTec.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _0() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("0", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _0_deg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("0_deg", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _0Un() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("0Un", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _135_deg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("135_deg", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _180_deg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("180_deg", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1Un() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("1Un", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _225_deg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("225_deg", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _270_deg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("270_deg", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2Un() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("2Un", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("3", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _315_deg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("315_deg", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3Un() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("3Un", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("4", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _45_deg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("45_deg", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4Un() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("4Un", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("5", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5Un() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("5Un", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("6", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6Un() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("6Un", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("7", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7Un() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("7Un", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _885_Sunscoop_Shaded() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("885_Sunscoop_Shaded", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _90_deg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("90_deg", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AirscoopDiagram() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AirscoopDiagram", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AirSun_3() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AirSun_3", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Basic() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Basic", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Basic_2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Basic_2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CYDAFEN_Logo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CYDAFEN_Logo", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DAD() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DAD", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Jalritec_Logo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Jalritec_Logo", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NoBendsWithLine() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NoBendsWithLine", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OneBendWithLine() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OneBendWithLine", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RAD() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RAD", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Sunstract_shaded() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Sunstract_shaded", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TasRed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TasRed", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TwoBendsWithLine() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TwoBendsWithLine", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
