' Models a hot-water circuit of one tank, one pump and one DHW group, and exports it into a TPD
' plant room. When the circuit has a Parent, Components and Clear act on that parent instead of
' this circuit. Setting CircuitLength sizes the group and tank pressure drops and the pump's peak
' pressure once a group is attached. Clone and Serialise keep the group link and its regs object
' in step, resolving the group through the plant room's DHWGroups list.
Imports System.ComponentModel
Imports System.Resources
Imports Karvonite40.Karvonite.Engineering
Imports TPD

Public Class dcircTank
    Inherits BaseCircuit

    Dim TankField As compTank = Nothing
    Dim PumpField As compPump = Nothing
    Dim DHWGroupField As DHWGroup = Nothing
    Dim rm As ResourceManager =
            My.Resources.Resources.ResourceManager()

    Public Sub New()
        MyBase.New
        Name = rm.GetString("LBL_NewDHWCircuit")

        TankField = New compTank
        PumpField = New compPump
    End Sub

    ''' <summary>
    ''' With a Parent, the parent's list is returned, so callers see and change the parent's
    ''' components rather than this circuit's own.
    ''' </summary>
    Public Overrides ReadOnly Property Components As Collections.ObjectModel.Collection(Of compBase)
        Get
            If Parent IsNot Nothing Then
                Return Parent.Components
            End If
            Return MyBase.Components
        End Get
    End Property

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.D_Tank
        End Get
    End Property

    ''' <summary>
    ''' With a Parent, only the parent is cleared, and this circuit's own group is left as it is.
    ''' Otherwise the group is unlinked and removed from DHWGroups if it is listed there.
    ''' </summary>
    Public Overrides Sub Clear()
        If Parent IsNot Nothing Then
            Parent.Clear()
            Exit Sub
        End If
        If DHWGroup IsNot Nothing Then
            DHWGroup.Circuit = Nothing
            If TheProject.Plantroom.DHWGroups.Contains(DHWGroup) Then
                TheProject.Plantroom.DHWGroups.Remove(DHWGroup)
            End If
        End If
        DHWGroup = Nothing
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Dim ret As Integer = 0
            ret += tpdxEnums.GroupType.DHW
            Return ret
        End Get
    End Property

    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            ' Example: a length of 40 gives the group 17 + 40 / 4 = 27, the tank a fixed 25, and
            ' the pump (25 + 27) / 0.712, about 73.0.
            MyBase.CircuitLength = value
            If DHWGroup IsNot Nothing Then
                DHWGroup.DesignPressureDrop = 17 + (CircuitLength / 4)
                Tank.DesignPressureDropTank = 25
                Pump.PeakPressure = (Tank.DesignPressureDropTank + DHWGroup.DesignPressureDrop) / 0.712
            End If
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Tank")>
    Public Property Tank As compTank
        Get
            Return TankField
        End Get
        Set(value As compTank)
            TankField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Pump")>
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DHWGroup")>
    Public Property DHWGroup As DHWGroup
        Get
            Return DHWGroupField
        End Get
        Set(value As DHWGroup)
            DHWGroupField = value
        End Set
    End Property

    ''' <summary>
    ''' Places the tank, pump and group in a row 100 apart, starting at offset.X + 200. It pipes an
    ''' open chain, junction → tank → pump → group → second junction, with the upward and downward
    ''' junctions at its ends. No names or controller are set. The group's existing TPDObject is
    ''' used, so that object must already exist.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Drawing.Point)
        Dim junc As PlantJunction = plnt.AddJunction
        Dim junc2 As PlantJunction = plnt.AddJunction
        Dim tpdTank As TPD.Tank = Tank.Export(plnt, True)
        Dim dhw As TPD.DHWGroup = DHWGroup.TPDObject
        Dim tpdPump As TPD.Pump = Pump.Export(plnt, True)

        tpdTank.SetPosition(offset.X + 200, offset.Y)
        tpdPump.SetPosition(offset.X + 300, offset.Y)
        dhw.SetPosition(offset.X + 400, offset.Y)

        junc.SetPosition(offset.X + 220, offset.Y + 120)
        junc2.SetPosition(offset.X + 360, offset.Y + 70)

        junc.SetDirection(tpdDirection.tpdDirUp)
        junc2.SetDirection(tpdDirection.tpdDirDown)

        plnt.AddPipe(junc, 1, tpdTank, 1)
        plnt.AddPipe(tpdTank, 1, tpdPump, 1)
        plnt.AddPipe(tpdPump, 1, dhw, 1)
        plnt.AddPipe(dhw, 1, junc2, 1)

    End Sub

    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' DHWGroup, Tank and Pump are set before CircuitLength, so its setter sizes the cloned
        ' parts. grps must contain the current group, or Item throws.
        Dim myClone As New dcircTank With {
            .BRUKL_HVACMonitoring = BRUKL_HVACMonitoring,
            .Name = Name,
            .DHWGroup = grps.Item(DHWGroup),
            .Tank = Tank.Clone(Nothing, srcs, Nothing, Nothing),
            .Pump = Pump.Clone(Nothing, srcs, Nothing, Nothing),
            .CircuitLength = CircuitLength
        }
        ' The cloned group receives a new regs object that copies only the DHW type. DirectCast
        ' throws if the source regs object is not a BRUKL_DHWCirc.
        Dim srcReg As BRUKL_DHWCirc = DirectCast(DHWGroup.RegsObject, BRUKL_DHWCirc)
        Dim regsObj As New BRUKL_DHWCirc With {
            .DHWType = New BRUKLDHWType(srcReg.DHWType.Type)
        }
        myClone.DHWGroup.RegsObject = regsObj

        Return myClone
    End Function

    ''' <summary>
    ''' Field-only setter used as the read callback of SerialiseIndex. The group's back-reference is
    ''' restored afterwards in Serialise.
    ''' </summary>
    Public Sub SetDHWGroup(y As DHWGroup)
        DHWGroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise(Of compTank)("Tank", TankField)
        node.Serialise(Of compPump)("Pump", PumpField)
        node.SerialiseIndex("DHWGroup", TheProject.Plantroom.DHWGroups, DHWGroupField, AddressOf SetDHWGroup)
        ' On read, a group's back-reference to this circuit is restored.
        If node.Type = XmlWrapper.WRType.Read AndAlso DHWGroupField IsNot Nothing Then
            DHWGroupField.Circuit = Me
        End If
    End Sub
End Class
