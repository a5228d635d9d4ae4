' Reference auxiliary figures: a fixed auxiliary power density and a lookup of extract-fan SFP by
' fan type.
Imports TPDx2021

Public Class ReferenceAuxiliary

#Region "GetRefereceFanSFP"
  Public Const ReferenceAuxPowerDensity As Double = 0.620

  ''' <summary>
  ''' Centrifugal gives 0.8, axial 0.5 and none 0. Any other fan type throws
  ''' NotImplementedException.
  ''' </summary>
  Public Shared Function GetReferenceExtractFanSFP(extractFanType As tpdxEnums.ExtractFanType) As Double

    Select Case extractFanType
      Case tpdxEnums.ExtractFanType.Centrifugal
        Return 0.8
      Case tpdxEnums.ExtractFanType.Axial
        Return 0.5
      Case tpdxEnums.ExtractFanType.None
        Return 0
      Case Else
        Throw New NotImplementedException
    End Select
  End Function

#End Region

End Class
