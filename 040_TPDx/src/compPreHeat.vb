''' <summary>
''' A preheat coil built on the heat coil component: it adds an Enabled flag and writes itself into
''' a TPD system as either a heating coil or a DX coil. It always has a target temperature, starting
''' at 5, which both export methods write as the heating setpoint. Duty is exported as sized against
''' the design condition when it reads as the localized sized label; otherwise it is exported as the
''' stored fixed value. Both exports then take on the TPD object's GUID and keep that object as
''' TPDObject.
''' </summary>
Public Class compPreHeat
    Inherits compHeatCoil

    Private EnabledField As Boolean = False

    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
        Name = rm.GetString("LBL_PreHeatCoil") 'MAGIC_STRING'
        DutyField = -1
        TargetTemp = 5
    End Sub

    ''' <summary>
    ''' A target temperature is always reported, and the setter discards its value, so assigning
    ''' this property, as Clone does, changes nothing.
    ''' </summary>
    Public Overrides Property HasTargetTemp As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property

    <OurDisplayName("LBL_Enabled")>
    Public Property Enabled As Boolean
        Get
            ' Under the UKBRStudio client the coil always reads as disabled, whatever EnabledField
            ' holds; other clients see the stored flag.
            Select Case LaunchClient
                Case LaunchClientType.UKBRStudio
                    Return False
                Case Else
                    Return EnabledField
            End Select
        End Get
        Set(value As Boolean)
            ' The value is stored under every client, and the active property grid is refreshed
            ' only on a real change, so the displayed Enabled value stays current.
            If Not EnabledField = value Then
                EnabledField = value
                If ActiveGrid IsNot Nothing Then
                    ActiveGrid.Refresh()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property ReferenceEnabled As Boolean
        Get
            Return EnabledField
        End Get
    End Property

    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), circs As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim C As New compPreHeat
        ' Copying goes through the getter, so under UKBRStudio the clone's stored flag becomes
        ' False even when the original's is True.
        C.Enabled = Enabled
        C.GroupType = GroupType
        C.Duty = Duty
        C.GUID = GUID
        C.Name = Name
        C.HasSetpoint = HasSetpoint
        C.HasTargetTemp = HasTargetTemp
        C.DeltaT = DeltaT
        C.ParentObject = sys
        C.TargetTemp = TargetTemp
        ' dcs and circs map original objects to their copies; Item raises KeyNotFoundException for
        ' a missing key, so the maps must cover every linked design condition and heating group.
        If Me.DesignCondition IsNot Nothing And dcs IsNot Nothing Then
            C.DesignCondition = dcs.Item(Me.DesignCondition)
        End If
        If HeatingGroup IsNot Nothing And circs IsNot Nothing Then
            C.HeatingGroup = circs.Item(HeatingGroup)
        End If

        Return C
    End Function

    ''' <summary>
    ''' With bAdd true, obj must be a TPD.System and a new heating coil is added to it; otherwise
    ''' obj is an existing TPD.HeatingCoil, which is overwritten in place.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim hc As TPD.HeatingCoil
        If bAdd Then
            hc = DirectCast(obj, TPD.System).AddHeatingCoil
        Else
            hc = DirectCast(obj, TPD.HeatingCoil)
        End If
        hc.Setpoint.Value = TargetTemp
        If Me.ElecGroup IsNot Nothing Then
            With Me.ElecGroup
                hc.SetElectricalGroup1(.TPDObject)
            End With
        End If

        If Me.FuelGroup IsNot Nothing Then
            With Me.FuelGroup
                hc.SetFuelGroup(.TPDObject)
            End With
        End If

        If HeatingGroup IsNot Nothing Then
            With HeatingGroup
                hc.SetHeatingGroup(.TPDObject)
            End With
        End If

        ' Duty is matched against the localized sized label; ASHRAE projects also get a 1.25 size
        ' fraction, and any other duty text exports DutyField as a fixed value.
        If Duty = rm.GetString("LBL_Sized") Then
            hc.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableSized

            If ParentObject.IsAshrae Then hc.Duty.SizeFraction = 1.25
            If DesignCondition IsNot Nothing Then
                hc.Duty.AddDesignCondition(DirectCast(DesignCondition.TPDObject, TPD.DesignConditionLoad))
            End If
        Else
            hc.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
            hc.Duty.Value = DutyField
        End If
        GUID = hc.GUID
        TPDObject = hc
        Return hc
    End Function

    Public Overrides Function ExportDXHeatingCoil(obj As Object, bAdd As Boolean) As Object
        Dim dx As TPD.DXCoil
        If bAdd Then
            dx = DirectCast(obj, TPD.System).AddDXCoil
        Else
            dx = DirectCast(obj, TPD.DXCoil)
        End If
        dx.HeatingSetpoint.Value = TargetTemp
        If Me.RefrigerantGroup IsNot Nothing Then
            With Me.RefrigerantGroup
                dx.SetRefrigerantGroup(.TPDObject)
            End With
        End If

        If Duty = rm.GetString("LBL_Sized") Then
            dx.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableSized

            If ParentObject.IsAshrae Then dx.HeatingDuty.SizeFraction = 1.25
            If DesignCondition IsNot Nothing Then
                dx.HeatingDuty.AddDesignCondition(DirectCast(DesignCondition.TPDObject, TPD.DesignConditionLoad))
            End If
        Else
            dx.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
            dx.HeatingDuty.Value = DutyField
        End If
        ' The DX coil gets a fixed cooling duty of 0 and a cooling setpoint of 150, so only its
        ' heating side takes values from this component.
        dx.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
        dx.CoolingDuty.Value = 0
        dx.CoolingSetpoint.Value = 150
        GUID = dx.GUID
        TPDObject = dx
        Return dx
    End Function

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' The stored flag is persisted rather than Enabled, so saving under UKBRStudio does not
        ' turn a stored True into False.
        node.Serialise("Enabled", EnabledField)
    End Sub

End Class
