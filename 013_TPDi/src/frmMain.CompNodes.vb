' Fills a three-axis profile modifier table from the SQLite efficiency rows of a named heat pump
' boiler, and defines tree-node wrappers that expose component data for display plus a component
' group container. CorrectBoilerByTempAndPartLoad first reads the largest COP, then sizes the
' table from distinct-value counts, then gives each distinct axis value a 1-based position, then
' writes every row's COP divided by that maximum into the cell those positions address. Each node
' keeps its component in the inherited CompField and casts it to a concrete type on every property
' read.
Imports System.Collections.ObjectModel
Imports System.Data.SQLite
Imports TPD
Imports EDSL.Controls.Tree

Partial Public Class frmMain
    Inherits Form


    ''' <summary>
    ''' Holds per-category integer counters, each starting at zero, with separate failure and
    ''' critical totals at the end.
    ''' </summary>
    Private Class ImportInfo
        Public iASHP As Integer = 0
        Public iWSHP As Integer = 0
        Public iDXCU As Integer = 0
        Public iDXC As Integer = 0
        Public iSB As Integer = 0
        Public iMB As Integer = 0
        Public iFanFails As Integer = 0
        Public iExchanger As Integer = 0
        Public iSupplyFanFails As Integer = 0
        Public iExtractFanFails As Integer = 0
        Public iChilledBeam As Integer = 0

        Public iFailCount As Integer = 0
        Public iCritCount As Integer = 0
    End Class


    ''' <summary>
    ''' Returns False when the size query yields no row or any axis size reads back as zero, and
    ''' True once every cell is written. The connection must already be open. Every command and
    ''' reader goes into lstDisposables so the Finally block can release them on success, early
    ''' return or exception.
    ''' </summary>
    Private Function CorrectBoilerByTempAndPartLoad(cnDB As SQLiteConnection, tabMod As ProfileDataModifierTable, strUnitName As String) As Boolean
        Dim MaxCOP As Double
        ' Items are added in creation order, so a reader always follows the command that produced
        ' it in the list.
        Dim lstDisposables As List(Of IDisposable) = New List(Of IDisposable)
        Try

            Dim cmdSelectMaxCOP As SQLiteCommand = New SQLiteCommand("SELECT MAX(eff.COP) FROM HPB_Efficiency eff JOIN HeatPumpBoiler b ON b.HeatPumpBoilerID = eff.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", cnDB)
            lstDisposables.Add(cmdSelectMaxCOP)
            cmdSelectMaxCOP.Parameters.AddWithValue("@BoilerName", strUnitName)
            Dim drReader As SQLiteDataReader = cmdSelectMaxCOP.ExecuteReader
            lstDisposables.Add(drReader)

            ' MAX with no matching rows yields NULL, which leaves MaxCOP at zero. The division
            ' further down is still reached only when the axis counts are non-zero, which needs at
            ' least one matching row.
            Do While drReader.Read
                If Not drReader.IsDBNull(0) Then
                    MaxCOP = CDbl(drReader.GetValue(0))
                End If
            Loop

            Dim cmdSelectSizes As SQLiteCommand = New SQLiteCommand("SELECT COUNT(DISTINCT eff.ODB), COUNT(DISTINCT eff.WaterTemp), COUNT(DISTINCT eff.PartLoad) FROM HeatPumpBoiler b JOIN HPB_Efficiency eff ON b.HeatPumpBoilerID = eff.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", cnDB)
            lstDisposables.Add(cmdSelectSizes)
            cmdSelectSizes.Parameters.AddWithValue("@BoilerName", strUnitName)
            Dim drReaderSizes As SQLiteDataReader = cmdSelectSizes.ExecuteReader
            lstDisposables.Add(drReaderSizes)
            Dim iODBCount As Integer
            Dim iWaterTempCount As Integer
            Dim iPartLoadCount As Integer

            ' An aggregate query without GROUP BY returns one row even when no boiler matches,
            ' with all counts zero. An unknown boiler is therefore rejected by the axis-size check
            ' below, not by this Else branch.
            If drReaderSizes.Read Then
                iODBCount = CType(drReaderSizes.GetValue(0), Integer)
                iWaterTempCount = CType(drReaderSizes.GetValue(1), Integer)
                iPartLoadCount = CType(drReaderSizes.GetValue(2), Integer)

                CType(tabMod, IProfileDataModifierTable).SetSize(iODBCount, iWaterTempCount, iPartLoadCount)

            Else
                Return False
            End If

            ' Reads the sizes back from the table rather than trusting the counts, so any
            ' zero-length axis stops the function before axis values or data are written.
            If CType(tabMod, IProfileDataModifierTable).GetAxisSize(1) = 0 OrElse CType(tabMod, IProfileDataModifierTable).GetAxisSize(2) = 0 OrElse CType(tabMod, IProfileDataModifierTable).GetAxisSize(3) = 0 Then
                Return False
            End If

            tabMod.Multiplier = tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierNone
            ' Axis numbers 1, 2 and 3 stand for ODB, water temperature and part load. SetAxisValue
            ' and SetDataValue take their arguments in this same order.
            CType(tabMod, IProfileDataModifierTable).SetVariable(1, tpdProfileDataVariableType.tpdProfileDataVariableTypeODB)
            CType(tabMod, IProfileDataModifierTable).SetVariable(2, tpdProfileDataVariableType.tpdProfileDataVariableTypeWaterTemp)
            CType(tabMod, IProfileDataModifierTable).SetVariable(3, tpdProfileDataVariableType.tpdProfileDataVariableTypePartLoad)

            Dim cmdSelectODBs As SQLiteCommand = New SQLiteCommand("SELECT eff.ODB FROM HeatPumpBoiler b JOIN HPB_Efficiency eff ON b.HeatPumpBoilerID = eff.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName GROUP BY eff.ODB", cnDB)
            lstDisposables.Add(cmdSelectODBs)
            cmdSelectODBs.Parameters.AddWithValue("@BoilerName", strUnitName)
            Dim drReaderODBs As SQLiteDataReader = cmdSelectODBs.ExecuteReader
            lstDisposables.Add(drReaderODBs)

            ' Maps each ODB value to its axis position so data rows can be placed later. For
            ' example, ODBs -5, 0 and 7 get positions 1, 2 and 3 in the order the query returns
            ' them.
            Dim dictODBs As Dictionary(Of Double, Integer) = New Dictionary(Of Double, Integer)
            Dim index As Integer = 0

            Do While drReaderODBs.Read
                Dim dodb = CType(drReaderODBs.GetValue(0), Double)
                ' GROUP BY already returns each value once. The ContainsKey guard keeps Add from
                ' throwing if the Double conversion ever maps two rows to the same key.
                If Not dictODBs.ContainsKey(dodb) Then
                    index += 1
                    CType(tabMod, IProfileDataModifierTable).SetAxisValue(1, index, dodb)
                    dictODBs.Add(dodb, index)
                End If
            Loop

            Dim cmdSelectWT As SQLiteCommand = New SQLiteCommand("SELECT eff.WaterTemp FROM HeatPumpBoiler b JOIN HPB_Efficiency eff ON b.HeatPumpBoilerID = eff.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName GROUP BY eff.WaterTemp", cnDB)
            lstDisposables.Add(cmdSelectWT)
            cmdSelectWT.Parameters.AddWithValue("@BoilerName", strUnitName)
            Dim drReaderWTs As SQLiteDataReader = cmdSelectWT.ExecuteReader
            lstDisposables.Add(drReaderWTs)

            Dim dictWT As Dictionary(Of Double, Integer) = New Dictionary(Of Double, Integer)
            ' Positions restart at 1 for the water temperature axis and fill it the same way as
            ' the ODB axis.
            index = 0

            Do While drReaderWTs.Read

                Dim wt = CType(drReaderWTs.GetValue(0), Double)
                If Not dictWT.ContainsKey(wt) Then
                    index += 1
                    CType(tabMod, IProfileDataModifierTable).SetAxisValue(2, index, wt)
                    dictWT.Add(wt, index)
                End If
            Loop

            Dim cmdSelectPL As SQLiteCommand = New SQLiteCommand("SELECT eff.PartLoad FROM HeatPumpBoiler b JOIN HPB_Efficiency eff ON b.HeatPumpBoilerID = eff.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName GROUP BY eff.PartLoad", cnDB)
            lstDisposables.Add(cmdSelectPL)
            cmdSelectPL.Parameters.AddWithValue("@BoilerName", strUnitName)
            Dim drReaderPLs As SQLiteDataReader = cmdSelectPL.ExecuteReader
            lstDisposables.Add(drReaderPLs)

            Dim dictPL As Dictionary(Of Double, Integer) = New Dictionary(Of Double, Integer)
            ' Part load positions also restart at 1, matching the third size passed to SetSize.
            index = 0

            Do While drReaderPLs.Read
                Dim pl = CType(drReaderPLs.GetValue(0), Double)
                If Not dictPL.ContainsKey(pl) Then
                    index += 1
                    CType(tabMod, IProfileDataModifierTable).SetAxisValue(3, index, pl)
                    dictPL.Add(pl, index)
                End If
            Loop

            Dim cmdSelectData As SQLiteCommand = New SQLiteCommand("SELECT b.Name, eff.ODB, eff.WaterTemp, eff.PartLoad, eff.COP FROM HeatPumpBoiler b JOIN HPB_Efficiency eff ON b.HeatPumpBoilerID = eff.HeatPumpBoiler_HeatPumpBoilerID WHERE b.Name = @BoilerName", cnDB)
            lstDisposables.Add(cmdSelectData)
            cmdSelectData.Parameters.AddWithValue("@BoilerName", strUnitName)
            Dim drReaderData As SQLiteDataReader = cmdSelectData.ExecuteReader
            lstDisposables.Add(drReaderData)

            ' Each row's ODB, water temperature and part load are turned into positions through
            ' the three dictionaries, which were built from the same boiler filter, so every
            ' lookup finds its key. For example, a row with COP 3.0 and MaxCOP 4.0 stores 0.75,
            ' and the row holding the maximum stores 1.0.
            Do While drReaderData.Read
                Dim dcop = CType(drReaderData.GetValue(4), Double)
                CType(tabMod, IProfileDataModifierTable).SetDataValue(dictODBs(CType(drReaderData.GetValue(1), Double)), dictWT(CType(drReaderData.GetValue(2), Double)), dictPL(CType(drReaderData.GetValue(3), Double)), (dcop / MaxCOP))
            Loop

            Return True
        Finally
            ' Disposal runs in reverse, so each reader is released before the command that created
            ' it.
            For i As Integer = lstDisposables.Count - 1 To 0 Step -1
                lstDisposables(i).Dispose()
            Next
        End Try
    End Function

End Class

''' <summary>
''' Base tree node that wraps one component. Name and Type are read live from the component on every
''' access, so they reflect later changes to it.
''' </summary>
Friend Class CompBaseNode
       Inherits Node

    ''' <summary>
    ''' Shared with every subclass. Each subclass casts it to its own component type, so wrapping
    ''' the wrong type throws InvalidCastException on the first such property read, not in the
    ''' constructor.
    ''' </summary>
    Protected CompField As CompBase

    Public Sub New(c As CompBase)
        MyBase.New()
        CompField = c
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return CompField.Name
        End Get
    End Property

    Public ReadOnly Property Type As tpdiEnums.ComponentType
        Get
            ' Converts the component's type value to the tpdiEnums.ComponentType enum by a plain
            ' CType conversion.
            Return CType(CompField.Type, tpdiEnums.ComponentType)
        End Get
    End Property

End Class

''' <summary>
''' Adds nothing to the base node.
''' </summary>
Friend Class CompGroupNode
    Inherits CompBaseNode
    Public Sub New(c As CompBase)
        MyBase.New(c)
    End Sub
End Class

''' <summary>
''' Expects CompField to hold a DXCoilComp. AppliedUnit casts only to Comp, so it works for any
''' Comp.
''' </summary>
Friend Class DXCoilCompNode
    Inherits CompBaseNode

    Public Sub New(c As CompBase)
        MyBase.New(c)
    End Sub
    Public ReadOnly Property CoolingCapacity As Single
        Get
            Return CSng(CType(CompField, DXCoilComp).CoolingCapacity)
        End Get
    End Property
    ''' <summary>
    ''' A negative capacity is shown as "-". Otherwise the value is formatted with two decimals, so
    ''' 12.345 becomes "12.35" using the current culture's decimal separator.
    ''' </summary>
    Public ReadOnly Property CoolingCapacityString As String
        Get
            If CType(CompField, DXCoilComp).CoolingCapacity >= 0.0 Then
                Return CType(CompField, DXCoilComp).CoolingCapacity.ToString("F2")
            Else
                Return "-"
            End If
        End Get
    End Property

    Public ReadOnly Property HeatingCapacity As Single
        Get
            Return CSng(CType(CompField, DXCoilComp).HeatingCapacity)
        End Get
    End Property
    Public ReadOnly Property HeatingCapacityString As String
        Get
            If CType(CompField, DXCoilComp).HeatingCapacity >= 0.0 Then
                Return CType(CompField, DXCoilComp).HeatingCapacity.ToString("F2")
            Else
                Return "-"
            End If
        End Get
    End Property
    ''' <summary>
    ''' The setter writes straight to the wrapped component, so an edit made through the node
    ''' changes the component itself.
    ''' </summary>
    Public Property AppliedUnit As String
        Get
            Return CType(CompField, Comp).AppliedUnit
        End Get
        Set(ByVal strAppliedUnit As String)
            CType(CompField, Comp).AppliedUnit = strAppliedUnit
        End Set
    End Property
End Class

Friend Class HeatPumpCompNode
    Inherits CompBaseNode

    ''' <summary>
    ''' Supplies the localized labels used by MethodString.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New(c As CompBase)
        MyBase.New(c)

    End Sub
    Public ReadOnly Property CoolingCapacity As Single
        Get
            Return CSng(CType(CompField, HeatPumpComp).CoolingCapacity)
        End Get
    End Property
    Public ReadOnly Property CoolingCapacityString As String
        Get
            If CType(CompField, HeatPumpComp).CoolingCapacity >= 0.0 Then
                Return CType(CompField, HeatPumpComp).CoolingCapacity.ToString("F2")
            Else
                Return "-"
            End If
        End Get
    End Property

    Public ReadOnly Property HeatingCapacity As Single
        Get
            Return CSng(CType(CompField, HeatPumpComp).HeatingCapacity)
        End Get
    End Property
    Public ReadOnly Property HeatingCapacityString As String
        Get
            If CType(CompField, HeatPumpComp).HeatingCapacity >= 0.0 Then
                Return CType(CompField, HeatPumpComp).HeatingCapacity.ToString("F2")
            Else
                Return "-"
            End If
        End Get
    End Property

    Public Property AppliedUnit As String
        Get
            Return CType(CompField, Comp).AppliedUnit
        End Get
        Set(ByVal strAppliedUnit As String)
            CType(CompField, Comp).AppliedUnit = strAppliedUnit
        End Set
    End Property

    ''' <summary>
    ''' Kept on the node, not on the component. It starts as an empty list, and the setter replaces
    ''' the reference rather than copying items.
    ''' </summary>
    Protected CompatibilityListField As List(Of String) = New List(Of String)
    Public Property CompatibilityList As List(Of String)
        Get
            Return CompatibilityListField
        End Get
        Set(value As List(Of String))
            CompatibilityListField = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the heat pump type on the wrapped component, so MethodString always
    ''' reflects the latest value set here.
    ''' </summary>
    Public Property Method As tpdHeatPumpType
        Get
            Return CType(CompField, HeatPumpComp).Method
        End Get
        Set(ByVal heatPumpType As tpdHeatPumpType)
            CType(CompField, HeatPumpComp).Method = heatPumpType
        End Set
    End Property
    ''' <summary>
    ''' Single split, multi split and VRF map to resource labels. The two BC variants return fixed
    ''' text, and any other value returns "?".
    ''' </summary>
    Public ReadOnly Property MethodString As String
        Get
            Select Case Method
                Case tpdHeatPumpType.tpdHeatPumpTypeSingleSplit
                    Return rm.GetString("LBL_SingleSplit")
                Case tpdHeatPumpType.tpdHeatPumpTypeMultiSplit
                    Return rm.GetString("LBL_MultiSplit")
                Case tpdHeatPumpType.tpdHeatPumpTypeVRF
                    Return rm.GetString("LBL_VRF")
                Case tpdHeatPumpType.tpdHeatPumpTypeVRFBC
                    Return "VRFBC (should not be visible)"
                Case tpdHeatPumpType.tpdHeatPumpTypeHVRFBC
                    Return "HVRFBC (should not be visible)"
                Case Else
                    Return "?"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Read-only view of the attached-unit count stored on the wrapped HeatPumpComp.
    ''' </summary>
    Public ReadOnly Property AttachedUnits As Integer
        Get
            Return CType(CompField, HeatPumpComp).AttachedUnits
        End Get
    End Property

End Class

''' <summary>
''' Boiler wrapper exposing only heating capacity, with "-" for negative values, and the applied
''' unit.
''' </summary>
Friend Class BoilerCompNode
    Inherits CompBaseNode

    Public Sub New(c As CompBase)
        MyBase.New(c)
    End Sub

    Public ReadOnly Property HeatingCapacity As Single
        Get
            Return CSng(CType(CompField, BoilerComp).HeatingCapacity)
        End Get
    End Property
    Public ReadOnly Property HeatingCapacityString As String
        Get
            If CType(CompField, BoilerComp).HeatingCapacity >= 0.0 Then
                Return CType(CompField, BoilerComp).HeatingCapacity.ToString("F2")
            Else
                Return "-"
            End If
        End Get
    End Property
    Public Property AppliedUnit As String
        Get
            Return CType(CompField, Comp).AppliedUnit
        End Get
        Set(ByVal strAppliedUnit As String)
            CType(CompField, Comp).AppliedUnit = strAppliedUnit
        End Set
    End Property
End Class

''' <summary>
''' Exchanger wrapper. The design flow rate string shows "-" for a negative rate and two decimals
''' otherwise.
''' </summary>
Friend Class ExchangerCompNode
    Inherits CompBaseNode

    Public Sub New(c As CompBase)
        MyBase.New(c)
    End Sub

    Public ReadOnly Property DesignFlowRate As Single
        Get
            Return CSng(CType(CompField, ExchangerComp).DesignFlowRate)
        End Get
    End Property
    Public ReadOnly Property DesignFlowRateString As String
        Get
            If CType(CompField, ExchangerComp).DesignFlowRate >= 0.0 Then
                Return CType(CompField, ExchangerComp).DesignFlowRate.ToString("F2")
            Else
                Return "-"
            End If
        End Get
    End Property
    Public Property AppliedUnit As String
        Get
            Return CType(CompField, Comp).AppliedUnit
        End Get
        Set(ByVal strAppliedUnit As String)
            CType(CompField, Comp).AppliedUnit = strAppliedUnit
        End Set
    End Property
End Class

''' <summary>
''' Values come from the component's ChilledBeamData and are rounded before being narrowed to
''' Single.
''' </summary>
Friend Class ChilledBeamCompNode
    Inherits CompBaseNode

    Public Sub New(c As CompBase)
        MyBase.New(c)
    End Sub

    Public ReadOnly Property CoolingCapacity As Single
        Get
            ' Divides the zone cooling load by 1000 and rounds to three decimals, so 2345.6
            ' becomes 2.346.
            Return CSng(Math.Round(CType(CompField, ChilledBeamComp).ChilledBeamData.tpdZoneCoolingLoad / 1000, 3))
        End Get
    End Property
    ''' <summary>
    ''' The cooling radiant proportion is rounded to two decimals, so 0.456 becomes 0.46.
    ''' </summary>
    Public ReadOnly Property RPc As Single
        Get
            Return CSng(Math.Round(CType(CompField, ChilledBeamComp).ChilledBeamData.tbdCoolingRadiantProportion, 2))
        End Get
    End Property
    Public ReadOnly Property HeatingCapacity As Single
        Get
            ' The heating load is scaled the same way as the cooling load: divided by 1000 and
            ' rounded to three decimals.
            Return CSng(Math.Round(CType(CompField, ChilledBeamComp).ChilledBeamData.tpdZoneHeatingLoad / 1000, 3))
        End Get
    End Property
    Public ReadOnly Property RPh As Single
        Get
            Return CSng(Math.Round(CType(CompField, ChilledBeamComp).ChilledBeamData.tbdHeatingRadiantProportion, 2))
        End Get
    End Property
    Public ReadOnly Property FreshAirRate As Single
        Get
            ' Rounded to a whole number, so 123.6 becomes 124.
            Return CSng(Math.Round(CType(CompField, ChilledBeamComp).ChilledBeamData.tpdZoneSupplyAirVolume, 0))
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other wrappers, this casts to ChilledBeamComp rather than Comp.
    ''' </summary>
    Public Property AppliedUnit As String
        Get
            Return CType(CompField, ChilledBeamComp).AppliedUnit
        End Get
        Set(ByVal strAppliedUnit As String)
            CType(CompField, ChilledBeamComp).AppliedUnit = strAppliedUnit
        End Set
    End Property
    ''' <summary>
    ''' The setter replaces CompField, so every other property on this node reads from the new
    ''' component afterwards.
    ''' </summary>
    Public Property ChilledBeamComp As ChilledBeamComp
        Get
            Return CType(CompField, ChilledBeamComp)
        End Get
        Set(value As ChilledBeamComp)
            CompField = value
        End Set
    End Property
End Class

''' <summary>
''' Component that can contain nested groups and two separate component lists, one for the system
''' side and one for the plant side. Each collection starts empty, and each setter replaces the
''' whole collection reference.
''' </summary>
Public Class CompGroup
       Inherits CompBase
    Private GroupField As Collection(Of CompGroup) = New Collection(Of CompGroup)
    Public Property Group As Collection(Of CompGroup)
        Get
            Return GroupField
        End Get
        Set(value As Collection(Of CompGroup))
            GroupField = value
        End Set
    End Property

    Private SystemSideField As Collection(Of CompBase) = New Collection(Of CompBase)
    Public Property SystemSide As Collection(Of CompBase)
        Get
            Return SystemSideField
        End Get
        Set(value As Collection(Of CompBase))
            SystemSideField = value
        End Set
    End Property

    Private PlantSideField As Collection(Of CompBase) = New Collection(Of CompBase)
    Public Property PlantSide As Collection(Of CompBase)
        Get
            Return PlantSideField
        End Get
        Set(value As Collection(Of CompBase))
            PlantSideField = value
        End Set
    End Property
End Class
