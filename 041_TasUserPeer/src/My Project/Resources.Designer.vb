Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The project's resources (My Project\Resources.resx): button pictures and the zone data file extension.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("TasUserPeer.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property tick() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tick"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cross() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cross"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder_table() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder_table"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property table_save() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("table_save"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property defaultCBDMFileExtension() As String
            Get
                Return ResourceManager.GetString("defaultCBDMFileExtension")
            End Get
        End Property
    End Module
End Namespace
