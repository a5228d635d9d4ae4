''' <summary>
''' Contract for notional hot water storage and secondary circulation. It gives tank size,
''' insulation and loss, and a loop length from served area and country; pump power and loop loss
''' are then computed from that loop length.
''' </summary>
Public Interface INotionalSecondaryCirculation
#Region "Properties"

    ReadOnly Property TankInsulationThickness() As Double
    ReadOnly Property HasTimerSwitch() As Boolean
#End Region
    Function SecondaryCircLoopLength(ByVal HWSArea As Double, ByVal Country As CountryType) As Double
    Function SecondaryCircPumpPower(ByVal loopLength As Double, ByVal Country As CountryType) As Double
    Function TankVolume(ByVal HWSArea As Double, ByVal Country As CountryType) As Double
    Function SecondaryCircLoss(ByVal loopLength As Double, ByVal Country As CountryType) As Double
    Function TankLoss() As Double

End Interface
