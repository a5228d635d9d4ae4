Namespace My.Resources

    ''' <summary>The project's resources (My\Resources.resx): texts and images looked up by key.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("TPDx.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property LBL_Components() As String
            Get
                Return ResourceManager.GetString("LBL_Components")
            End Get
        End Property

        Friend ReadOnly Property LBL_Cooling() As String
            Get
                Return ResourceManager.GetString("LBL_Cooling")
            End Get
        End Property

        Friend ReadOnly Property LBL_Extract() As String
            Get
                Return ResourceManager.GetString("LBL_Extract")
            End Get
        End Property

        Friend ReadOnly Property LBL_FreshAir() As String
            Get
                Return ResourceManager.GetString("LBL_FreshAir")
            End Get
        End Property

        Friend ReadOnly Property LBL_HeatRecovery() As String
            Get
                Return ResourceManager.GetString("LBL_HeatRecovery")
            End Get
        End Property

        Friend ReadOnly Property LBL_Heating() As String
            Get
                Return ResourceManager.GetString("LBL_Heating")
            End Get
        End Property

        Friend ReadOnly Property LBL_PreHeatCoil() As String
            Get
                Return ResourceManager.GetString("LBL_PreHeatCoil")
            End Get
        End Property

        Friend ReadOnly Property LBL_TerminalFlowRate() As String
            Get
                Return ResourceManager.GetString("LBL_TerminalFlowRate")
            End Get
        End Property

        Friend ReadOnly Property LBL_Zone() As String
            Get
                Return ResourceManager.GetString("LBL_Zone")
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
