''' <summary>
''' Tree node that holds one borehole type's ID, borehole count, arrangement text and
''' distance-to-depth ratio. The constructor sets all four, and read-only properties expose them.
''' DistDepthRatio is the only derived value, turning the stored Double into display text.
''' </summary>
Friend Class BoreholeTypeNode
	Inherits EDSL.Controls.Tree.Node


	Public ReadOnly Property BoreholeTypeID As Integer
		Get
			Return BoreholeTypeIDField
		End Get
	End Property

	Public ReadOnly Property NumBoreholes As Integer
		Get
			Return NumBoreholesField
		End Get
	End Property

	Public ReadOnly Property Arrangement As String
		Get
			Return ArrangementField
		End Get
	End Property

	Public ReadOnly Property DistDepthRatio As String
		Get
			' With exactly one borehole the ratio is not shown, and the localized LBL_NA text is
			' returned instead; with three boreholes and 0.4567, N2 gives "0.46" in the current
			' culture's format.
			If NumBoreholes = 1 Then
				Return rm.GetString("LBL_NA")
			Else
				Return $"{DistDepthRatioField:N2}"
			End If
		End Get
	End Property

	Private BoreholeTypeIDField As Integer
	Private NumBoreholesField As Integer
	Private ArrangementField As String
	Private DistDepthRatioField As Double

	Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

	Public Sub New(_BoreholeTypeID As Integer, _NumBoreholes As Integer, _Arrangement As String, _DistDepthRatio As Double)
		BoreholeTypeIDField = _BoreholeTypeID
		NumBoreholesField = _NumBoreholes
		ArrangementField = _Arrangement
		DistDepthRatioField = _DistDepthRatio
	End Sub

End Class
