' Describes a notional plant using on/off flags, a numeric factor, a GUID and a collection of
' generator fuel types. IsEqual decides whether two descriptions match, comparing the scalar
' fields first and then the fuel types as an unordered collection. TopLitHeatingOnly reads three
' of the flags to pick out the case where there is no unlit or side-lit area, heating is on and
' cooling is off.
Option Explicit On
Option Strict On
Imports System.Collections.ObjectModel
Imports Ionic.Zip
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Linq

Public Class NotionalPlantDescription

    Public Property GUID As String

    Private _noLitSideLit As Boolean
    Public Property NoLitSideLit() As Boolean
        Get
            Return _noLitSideLit
        End Get
        Set(ByVal Value As Boolean)
            _noLitSideLit = Value
        End Set
    End Property

   
    Private _spaceHeating As Boolean
    Public Property SpaceHeating() As Boolean
        Get
            Return _spaceHeating
        End Get
        Set(ByVal Value As Boolean)
            _spaceHeating = Value
        End Set
    End Property

    Private _spaceCooling As Boolean
    Public Property SpaceCooling() As Boolean
        Get
            Return _spaceCooling
        End Get
        Set(ByVal Value As Boolean)
            _spaceCooling = Value
        End Set
    End Property

    Private _directElectric As Boolean
    Public Property DirectElectric() As Boolean
        Get
            Return _directElectric
        End Get
        Set(ByVal Value As Boolean)
            _directElectric = Value
        End Set
    End Property

    Private _highHWDemand As Boolean
    Public Property HighHWDemand() As Boolean
        Get
            Return _highHWDemand
        End Get
        Set(ByVal Value As Boolean)
            _highHWDemand = Value
        End Set
    End Property

    Private _hasStorageAndSecondaryCirculation As Boolean = False
    Public Property HasStorageAndSecondaryCirculation() As Boolean
        Get
            Return _hasStorageAndSecondaryCirculation
        End Get
        Set(ByVal Value As Boolean)
            _hasStorageAndSecondaryCirculation = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter swaps in a whole new collection object rather than copying its items; IsEqual
    ''' compares the items one by one with their own IsEqual.
    ''' </summary>
    Private _NotGeneratorFuelTypeCol As New Collection(Of HeatingGeneratorFuelType)
    Public Property NotGeneratorFuelTypeCol() As Collection(Of HeatingGeneratorFuelType)
        Get
            Return _NotGeneratorFuelTypeCol
        End Get
        Set(ByVal Value As Collection(Of HeatingGeneratorFuelType))
            _NotGeneratorFuelTypeCol = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0 and is compared exactly with &lt;&gt;, so even a tiny floating-point
    ''' difference makes two descriptions unequal.
    ''' </summary>
    Private _factor As Double = 0
    Public Property Factor() As Double
        Get
            Return _factor
        End Get
        Set(ByVal Value As Double)
            _factor = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns False at the first field that differs, so the cheap scalar checks run before the
    ''' nested loop over fuel types. The argument must not be Nothing, because its members are read
    ''' straight away.
    ''' </summary>
    Public Function IsEqual(ByVal notPlantDesc As NotionalPlantDescription) As Boolean
        If Me.Factor <> notPlantDesc.Factor Then Return False
        If Me.SpaceHeating <> notPlantDesc.SpaceHeating Then Return False
        If Me.SpaceCooling <> notPlantDesc.SpaceCooling Then Return False
        If Me.DirectElectric <> notPlantDesc.DirectElectric Then Return False
        ' DirectElectric already matches here, so GUID matters only for plants that are not
        ' direct electric.
        If Not Me.DirectElectric Then If Not String.Equals(Me.GUID, notPlantDesc.GUID) Then Return False
        If Me.NoLitSideLit <> notPlantDesc.NoLitSideLit Then Return False
        If Me.HighHWDemand <> notPlantDesc.HighHWDemand Then Return False
        If Me.HasStorageAndSecondaryCirculation <> notPlantDesc.HasStorageAndSecondaryCirculation Then Return False
        ' After the counts match, every fuel type here must have some equal fuel type in the other
        ' collection. Matches are not used up, so {A, A} against {A, B} still returns True: the
        ' counts are both 2 and each A finds the A.
        If Not Me.NotGeneratorFuelTypeCol.Count = notPlantDesc.NotGeneratorFuelTypeCol.Count Then Return False
        For Each fuelType As HeatingGeneratorFuelType In Me.NotGeneratorFuelTypeCol
            Dim foundOne As Boolean = False
            For Each fuelType2 As HeatingGeneratorFuelType In notPlantDesc.NotGeneratorFuelTypeCol
                If fuelType.IsEqual(fuelType2) Then
                    foundOne = True
                    Exit For
                End If
            Next
            If foundOne = False Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when NoLitSideLit is off, SpaceHeating is on and SpaceCooling is off; for
    ''' example, heating on, cooling off and NoLitSideLit off gives True. The remaining flags, the
    ''' factor and the fuel types do not affect the result.
    ''' </summary>
    Public Function TopLitHeatingOnly() As Boolean
        If Me.NoLitSideLit Then Return False
        If Me.SpaceCooling Then Return False
        If Not Me.SpaceHeating Then Return False
        Return True
    End Function
End Class
