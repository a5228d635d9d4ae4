''' <summary>
''' Gives a storage tank loss factor: a fixed value for an uninsulated vessel, otherwise 0.005 plus
''' a term that shrinks as thickness grows. PumpPowerData carries the pump power choice and
''' variable-pump flag read by PumpPowerDensity.
''' </summary>
Public Class BRUKLTankLossesCalculator
#Region "Methods"
    Const _uninsulatedStorageLoss As Double = 0.1425
    Public Shared Function CalculateTankLoss(ByVal insulationType As TankInsulation, ByVal thickness As Double) As Double
        ' Not checked for an uninsulated vessel, whose loss does not depend on the
        ' thickness.
        If thickness <= 0 AndAlso insulationType <> TankInsulation.UninsulatedVessel Then Throw New ArgumentException(String.Format("{0} must be bigger than zero.", NameOf(thickness)))

        Dim LossValue As Double
        Select Case insulationType
            Case TankInsulation.UninsulatedVessel : LossValue = _uninsulatedStorageLoss
            Case TankInsulation.LooseJacketOfInsulation : LossValue = CalculateTankLossForLooseJacketInsulation(thickness)
            Case TankInsulation.FactoryFittedInsulation : LossValue = CalculateTankLossForFactoryFittedInsulation(thickness)
            Case Else : Throw New NotImplementedException("CalculateTankLoss does not account for this type of insulation.")
        End Select

        CalculateTankLoss = LossValue
    End Function
    Private Shared Function CalculateTankLossForLooseJacketInsulation(ByVal thickness As Double) As Double
        ' Thickness 50 gives 0.005 + 1.76 / 62.8, about 0.0330.
        CalculateTankLossForLooseJacketInsulation = 0.005 + (1.76 / (thickness + 12.8))
    End Function
    Private Shared Function CalculateTankLossForFactoryFittedInsulation(ByVal thickness As Double) As Double
        ' Thickness 50 gives 0.005 + 0.55 / 54, about 0.0152, under half the loose jacket figure.
        CalculateTankLossForFactoryFittedInsulation = 0.005 + (0.55 / (thickness + 4))
    End Function
#End Region
End Class
Public Class PumpPowerData
    Public ePumpPower As enumPumpPower
    ''' <summary>
    ''' False makes PumpPowerDensity use the CSP figures, whatever config it is given.
    ''' </summary>
    Public bVariablePump As Boolean
    Public Sub New(ByVal power As enumPumpPower, ByVal bVar As Boolean)
        ePumpPower = power
        bVariablePump = bVar
    End Sub
End Class
