' Models a preheat coil in an HVAC system. It takes the heat-coil behaviour from its base class,
' sets a default target temperature of 5.0 and fixes the target-temperature flag. It adds an
' enable switch that Enabled and EnabledDisplay report as off while LCUKBR() is true, while
' ReferenceEnabled and Serialise use the stored value. Clone copies the settings into a new coil
' for another system. Export and ExportDXHeatingCoil write them to a TPD heating coil or DX coil,
' then keep its GUID and object for later linking.
Imports System.ComponentModel

Public Class compPreHeat
    Inherits compHeatCoil


    ''' <summary>
    ''' The stored switch is kept even while LCUKBR() hides it, so the choice survives and is what
    ''' gets saved.
    ''' </summary>
    Private EnabledField As Boolean = False


    Public Sub New(ByVal sys As HVACBase)
        MyBase.New(sys)

        Name = RM.GetString("LBL_PreHeatCoil")
        DutyField = -1
        TargetTemp = 5.0 '%Default target temp for Preheat coil is 5.0

    End Sub


    ''' <summary>
    ''' Always reports True, and values assigned to it are discarded, including the copy made in
    ''' Clone.
    ''' </summary>
    Public Overrides Property HasTargetTemp() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property


    <Browsable(False)>
    Public Property Enabled() As Boolean
        Get
            ' Reports off under LCUKBR(), whatever was stored, while the setter still updates the
            ' stored field.
            If LCUKBR() Then Return False

            Return EnabledField
        End Get
        Set(ByVal Value As Boolean)
            ' The grid is only refreshed on a real change, so assigning the current value does
            ' nothing.
            If EnabledField <> Value Then
                EnabledField = Value

                If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
            End If
        End Set
    End Property

    <OurDisplayName("LBL_Enabled")>
    <Editor(GetType(YesNoCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property EnabledDisplay() As String
        Get
            If LCUKBR() Then Return RM.GetString("LBL_No")

            If EnabledField = True Then
                Return RM.GetString("LBL_Yes")
            Else
                Return RM.GetString("LBL_No")
            End If
        End Get
        Set(ByVal Value As String)
            Dim bTemp As Boolean = False

            ' Only an exact match to the localized Yes label turns the coil on; any other text
            ' turns it off.
            If Value = RM.GetString("LBL_Yes") Then
                bTemp = True
            End If

            If EnabledField <> bTemp Then
                EnabledField = bTemp

                If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gives the raw stored switch, not masked by LCUKBR(), for code that needs the saved choice.
    ''' </summary>
    Public ReadOnly Property ReferenceEnabled() As Boolean
        Get
            Return EnabledField
        End Get
    End Property

    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal circs As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim pcoil As New compPreHeat(sys)

        ' Reads through the masked getter, so a coil cloned while LCUKBR() is true comes out
        ' disabled.
        pcoil.Enabled = Enabled
        pcoil.GroupType = GroupType
        pcoil.Duty = Duty
        pcoil.GUID = GUID
        pcoil.Name = Name
        pcoil.HasSetpoint = HasSetpoint
        pcoil.HasTargetTemp = HasTargetTemp
        pcoil.DeltaT = DeltaT
        pcoil.TargetTemp = TargetTemp

        ' dcs must contain the source's design condition, and circs its heating group, or the
        ' Dictionary lookup throws; with a null map the link is left unset.
        If DesignCondition IsNot Nothing AndAlso dcs IsNot Nothing Then pcoil.DesignCondition = dcs(DesignCondition)
        If HeatingGroup IsNot Nothing AndAlso circs IsNot Nothing Then pcoil.HeatingGroup = circs(HeatingGroup)

        Return pcoil
    End Function

    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim hc As TPD.HeatingCoil

        ' With bAdd, obj is a TPD system and a new heating coil is added to it; otherwise obj must
        ' already be that coil, which is overwritten.
        If bAdd Then
            hc = CType(obj, TPD.System).AddHeatingCoil
        Else
            hc = CType(obj, TPD.HeatingCoil)
        End If

        hc.Setpoint.Value = TargetTemp

        If ElecGroup IsNot Nothing Then hc.SetElectricalGroup1(ElecGroup.TPDObject)
        If FuelGroup IsNot Nothing Then hc.SetFuelGroup(FuelGroup.TPDObject)

        If HeatingGroup IsNot Nothing Then hc.SetHeatingGroup(HeatingGroup.TPDObject)

        ' A sized duty is left to TPD, tied to the design condition if one is set, with a size
        ' fraction of 5/4 = 1.25 under ASHRAE. Any other duty becomes a fixed limit of DutyField.
        If Duty = RM.GetString("LBL_Sized") Then

            hc.Duty.Type = TPD.tpdSizedVariable.ST_SIZED
            If ParentObject.IsAshrae Then
                hc.Duty.SizeFraction = 5.0 / 4.0
            End If
            If DesignCondition IsNot Nothing Then hc.Duty.AddDesignCondition(DesignCondition.TPDObject)

        Else
            hc.Duty.Type = TPD.tpdSizedVariable.ST_LIMIT

            hc.Duty.Value = DutyField

        End If

        ' Stored so that later exports can link to this coil through TPDObject, as this method
        ' does with the groups' TPDObject.
        GUID = hc.GUID
        TPDObject = hc

        Return hc
    End Function

    Public Overrides Function ExportDXHeatingCoil(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim coil As TPD.DXCoil

        If bAdd Then
            coil = CType(obj, TPD.System).AddDXCoil
        Else
            coil = CType(obj, TPD.DXCoil)
        End If

        coil.HeatingSetpoint.Value = TargetTemp

        If RefrigerantGroup IsNot Nothing Then coil.SetRefrigerantGroup(RefrigerantGroup.TPDObject)

        If Duty = RM.GetString("LBL_Sized") Then

            coil.HeatingDuty.Type = TPD.tpdSizedVariable.ST_SIZED
            If ParentObject.IsAshrae Then
                coil.HeatingDuty.SizeFraction = 5.0 / 4.0
            End If
            If DesignCondition IsNot Nothing Then coil.HeatingDuty.AddDesignCondition(DesignCondition.TPDObject)

        Else

            coil.HeatingDuty.Type = TPD.tpdSizedVariable.ST_LIMIT
            coil.HeatingDuty.Value = DutyField

        End If

        ' The DX coil's cooling side gets a limit of 0 and a fixed setpoint, so only the heating
        ' duty comes from this coil.
        coil.CoolingDuty.Type = TPD.tpdSizedVariable.ST_LIMIT
        coil.CoolingDuty.Value = 0

        coil.CoolingSetpoint.Value = 150

        GUID = coil.GUID
        TPDObject = coil

        Return coil
    End Function

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' Only the raw switch is added after the base fields, so the masked value is never what
        ' gets saved.
        node.Serialise("Enabled", EnabledField)
    End Sub
End Class
