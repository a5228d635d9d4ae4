''' <exclude />
Public Class ProfilePoint
	Implements IXmlSerialise

	''' <summary>
	''' The base two-argument constructor writes pX and pY directly, bypassing any overridden X or Y
	''' setter, while derived constructors assign through X and Y so their clamps apply.
	''' </summary>
	Dim pX As Double = 0
	Public Overridable Property X() As Double
		Get
			Return pX
		End Get
		Set(ByVal value As Double)
			pX = value
		End Set
	End Property

	Dim pY As Double = 0
	Public Overridable Property Y() As Double
		Get
			Return pY
		End Get
		Set(ByVal value As Double)
			pY = value
		End Set
	End Property

	Public Sub New()
	End Sub

	Public Sub New(ByVal xVal As Double, ByVal yVal As Double)
		pX = xVal
		pY = yVal
	End Sub

    ''' <summary>
    ''' The backing fields are written directly, so the saved values are whatever the fields hold.
    ''' </summary>
    Public Overridable Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("x", Me.pX)
        node.Serialise("y", Me.pY)
    End Sub
End Class

''' <exclude />
Public Class EfficiencyPoint
	Inherits ProfilePoint

	Public Sub New()
	End Sub

	''' <summary>
	''' Assigning through the overridden properties keeps any subclass setter logic in the path.
	''' </summary>
	Public Sub New(ByVal xVal As Double, ByVal yVal As Double)
		Me.X = xVal
		Me.Y = yVal
	End Sub

	''' <summary>
	''' The override only adds a grid category and a part-load label, and it stores through the base
	''' property.
	''' </summary>
	<System.ComponentModel.Category("Values")> _
	<OurDisplayName("LBL_PartLoad")> _
	Public Overrides Property X() As Double
		Get
			Return MyBase.X
		End Get
		Set(ByVal value As Double)
			MyBase.X = value
		End Set
	End Property

	<System.ComponentModel.Category("Values")> _
	<OurDisplayName("LBL_Efficiency")> _
	Public Overrides Property Y() As Double
		Get
			Return MyBase.Y
		End Get
		Set(ByVal value As Double)
			MyBase.Y = value
		End Set
	End Property


  ''' <summary>
  ''' The localised format takes the efficiency (Y) first and the part load (X) second.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return FmtStr("FMT_NumPCAtNumLoad", Me.Y.ToString, Me.X.ToString)
  End Function
End Class

''' <exclude />
Public Class COPPoint
	Inherits ProfilePoint

	Public Sub New()
	End Sub

	Public Sub New(ByVal xVal As Double, ByVal yVal As Double)
		Me.X = xVal
		Me.Y = yVal
	End Sub

	<System.ComponentModel.Category("Values")> _
	<OurDisplayName("LBL_PartLoad")> _
	Public Overrides Property X() As Double
		Get
			Return MyBase.X
		End Get

    Set(ByVal value As Double)
      ' A negative part load is stored as zero, so setting X to -0.2 stores 0.
      If value < 0.0# Then value = 0.0#
      MyBase.X = value
    End Set
	End Property

	<System.ComponentModel.Category("Values")> _
	<OurDisplayName("LBL_COP")> _
	Public Overrides Property Y() As Double
		Get
			Return MyBase.Y
		End Get
		Set(ByVal value As Double)
			MyBase.Y = value
		End Set
	End Property

  Public Overrides Function ToString() As String
    Return FmtStr("FMT_NumCOPAtNumLoad", Me.Y.ToString, Me.X.ToString)
  End Function

End Class

''' <exclude />
Public Class PVPoint
	Inherits ProfilePoint

	<System.ComponentModel.Category("Values")> _
	<OurDisplayName("LBL_Irradiance")> _
	Public Overrides Property X() As Double
		Get
			Return MyBase.X
		End Get
		Set(ByVal value As Double)
			MyBase.X = value
		End Set
	End Property

	<System.ComponentModel.Category("Values")> _
	<OurDisplayName("LBL_Efficiency")> _
	Public Overrides Property Y() As Double
		Get
			Return MyBase.Y
		End Get
		Set(ByVal value As Double)
			MyBase.Y = value
		End Set
	End Property

	''' <summary>
	''' A new irradiance point defaults to X of 0 and Y of 100, not the base default of 0 and 0.
	''' </summary>
	Public Sub New()
		MyBase.New()
		X = 0
		Y = 100
	End Sub

	Public Sub New(ByVal xVal As Double, ByVal yVal As Double)
		Me.X = xVal
		Me.Y = yVal
	End Sub


	Public Overrides Function ToString() As String
    ' X goes through Converter for its display units, while Y is shown as its raw number.
    Return FmtStr("FMT_NumPCAtNumIrradiance", Me.Y.ToString, Converter.GetStringByValue(Me.X, 71, 0, -1))
	End Function

End Class

''' <exclude />
Public Class TurbinePoint
	Inherits ProfilePoint

	<System.ComponentModel.Category("Values")> _
	<OurDisplayName("LBL_WindSpeedMS")> _
	Public Overrides Property X() As Double
		Get
			Return MyBase.X
		End Get

    Set(ByVal value As Double)
      ' A negative wind speed is stored as zero, so setting X to -3 stores 0.
      If value < 0.0# Then value = 0.0#
      MyBase.X = value
    End Set
	End Property
	<System.ComponentModel.Category("Values")> _
	<OurDisplayName("LBL_Efficiency")> _
	Public Overrides Property Y() As Double
		Get
			Return MyBase.Y
		End Get
		Set(ByVal value As Double)
			MyBase.Y = value
		End Set
	End Property

	''' <summary>
	''' A new turbine point defaults to X of 0 and Y of 100.
	''' </summary>
	Public Sub New()
		MyBase.New()
		X = 0
		Y = 100
	End Sub

	Public Sub New(ByVal xVal As Double, ByVal yVal As Double)
		Me.X = xVal
		Me.Y = yVal
	End Sub


	Public Overrides Function ToString() As String
    Return FmtStr("FMT_NumPCAtNum", Me.Y.ToString, Converter.GetStringByValue(Me.X, 32, 0, -1))
	End Function
End Class
