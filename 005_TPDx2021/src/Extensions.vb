''' <summary>
''' Each helper sits in its own module but shares the name ToFullString, so a bare
''' ToFullString(value) call or value.ToFullString resolves by the enum type.
''' </summary>
Public Module PanelEfficiencyMethodHelperMethods
    ''' <summary>
    ''' Maps each member to the text that tpdxGlobals.RM holds under a fixed LBL_ key, so the label
    ''' follows whatever resources RM supplies. ModuleEfficiency has no case here, so it comes back
    ''' as an empty string.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function ToFullString(value As PanelEfficiencyMethod) As String
        ' Seeding the implicit return value means any member without a case, or an out-of-range
        ' integer cast to the enum, falls through the Select and returns an empty string rather
        ' than Nothing.
        ToFullString = ""

        Select Case value
            Case PanelEfficiencyMethod.StandardTestConditions
                Return tpdxGlobals.RM.GetString("LBL_StandardTestConditions")
            Case PanelEfficiencyMethod.Detailed
                Return tpdxGlobals.RM.GetString("LBL_Detailed")
        End Select
    End Function
End Module

Public Module PanelCalcTypeHelperMethods
    ''' <summary>
    ''' Uses the same lookup pattern as the other helpers. EfficiencyMethod is not listed, so it
    ''' reaches Case Else and returns an empty string.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function ToFullString(value As PanelCalcType) As String
        ToFullString = ""

        Select Case value
            Case PanelCalcType.UseZoneSurface
                Return tpdxGlobals.RM.GetString("LBL_UseZoneSurface")
            Case PanelCalcType.SpecifyValues
                Return tpdxGlobals.RM.GetString("LBL_SpecifyValues")
            Case Else : Return ""
        End Select
    End Function
End Module

Public Module PVOverShadingHelperMethods
    ''' <summary>
    ''' Four shading levels map to four resource keys. Any other value keeps the empty string seeded
    ''' just below.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function ToFullString(value As PVOverShading) As String
        ToFullString = ""

        Select Case value
            Case PVOverShading.NoneOrVeryLittle
                Return tpdxGlobals.RM.GetString("LBL_PVShadingNoneLittle")
            Case PVOverShading.Modest
                Return tpdxGlobals.RM.GetString("LBL_PVShadingModest")
            Case PVOverShading.Significant
                Return tpdxGlobals.RM.GetString("LBL_PVShadingSignificant")
            Case PVOverShading.Heavy
                Return tpdxGlobals.RM.GetString("LBL_PVShadingHeavy")
        End Select
    End Function
End Module

Public Module PVVentStrategyHelperMethods
    ''' <summary>
    ''' Three ventilation levels each map to their own resource key. An unmatched value returns the
    ''' seeded empty string.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function ToFullString(value As PVVentStrategy) As String
        ToFullString = ""

        Select Case value
            Case PVVentStrategy.StrongOrForcedVent
                Return tpdxGlobals.RM.GetString("LBL_PVStrongForceVentModules")
            Case PVVentStrategy.ModerateVent
                Return tpdxGlobals.RM.GetString("LBL_PVModerateVentModules")
            Case PVVentStrategy.UnVent
                Return tpdxGlobals.RM.GetString("LBL_PVUnventilatedModules")
        End Select
    End Function
End Module

Public Module PVModuleTypeHelperMethods
    ''' <summary>
    ''' Unknown is mapped like the other members, to its own resource key, so only values outside
    ''' the seven listed cases return empty.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function ToFullString(value As PVModuleType) As String
        ToFullString = ""

        Select Case value
            Case PVModuleType.MonoCrystallineSi
                Return tpdxGlobals.RM.GetString("LBL_MonoCrystallineSilicon")
            Case PVModuleType.MultiCrystallineSi
                Return tpdxGlobals.RM.GetString("LBL_MultiCrystallineSilicon")
            Case PVModuleType.MultiLayerThinFilmAmorphousSi
                Return tpdxGlobals.RM.GetString("LBL_MultiLayerThinFilmAmorphousSi")
            Case PVModuleType.OtherThinFilmLayers
                Return tpdxGlobals.RM.GetString("LBL_OtherThinFilmLayers")
            Case PVModuleType.ThinFilmCdTe
                Return tpdxGlobals.RM.GetString("LBL_ThinFilmCdTe")
            Case PVModuleType.ThinFilmCuInGaSe2
                Return tpdxGlobals.RM.GetString("LBL_ThinFilmCuInGaSe2")
            Case PVModuleType.Unknown
                Return tpdxGlobals.RM.GetString("LBL_Unknown")
        End Select
    End Function
End Module

Public Module TankInsulationHelperMethods
    ''' <summary>
    ''' Unlike the other helpers, these labels are fixed English literals rather than resource
    ''' lookups, so they do not change with the text RM supplies. Case Else supplies the
    ''' empty-string fallback in place of a seeded return value.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function ToFullString(value As TankInsulation) As String

        Select Case value
            Case TankInsulation.UninsulatedVessel
                Return "Uninsulated Vessel"
            Case TankInsulation.LooseJacketOfInsulation
                Return "Loose Jacket of Insulation"
            Case TankInsulation.FactoryFittedInsulation
                Return "Factory Fitted Insulation"
            Case Else
                Return ""
        End Select
    End Function
End Module
