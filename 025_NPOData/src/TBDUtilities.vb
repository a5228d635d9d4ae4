' Holds the data objects this project works with. WeightedUValueObj stores area and U-value totals
' together with the names of the extreme surfaces. Zone owns a collection of Surface objects and a
' reference to a TBD zone, and ZoneGroup owns a collection of Zone objects. Both Zone and
' ZoneGroup create their collection in the constructor and expose it read-only, so callers change
' its contents through the returned collection instead of replacing it. Each offers a default
' indexer that finds a member by GUID, and Zone's shared helpers turn its enums into localized
' labels or fixed fractions.
Imports EDSL.Controls
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Linq

Imports TBDBE = TBD.BuildingElementType
Imports TBDBB = TBD.eBoundaryCondition


''' <summary>
''' A plain holder: the numeric totals start at zero and the surface names start empty unless the
''' second constructor supplies a name. WeightedUValue is stored, not computed from
''' TotalWeightedUValue and TotalArea, so code that fills the totals must also set it.
''' </summary>
Public Class WeightedUValueObj
	Public Property WUVOType() As NPOData.WeightedUValueObjType
	Public Property TotalArea() As Double = 0.0
	Public Property TotalWeightedUValue() As Double = 0.0
	Public Property WeightedUValue() As Double = 0.0
	Public Property MaxUValue() As Double = 0.0
	Public Property MaxSurfName() As String = ""
	Public Property MinUValue() As Double = 0.0
	Public Property MinSurfName() As String = ""

	Public Sub New()
	End Sub

	''' <summary>
	''' Seeds both the max and min surface names with the same text, which they keep until some code
	''' overwrites them.
	''' </summary>
	Public Sub New(_defName As String, _type As NPOData.WeightedUValueObjType)
		Me.MaxSurfName = _defName
		Me.MinSurfName = _defName
		Me.WUVOType = _type
	End Sub
End Class

Public Class Zone
	''' <summary>
	''' Created in the constructor and never reassigned, so Surfaces always returns the same live
	''' collection.
	''' </summary>
	Private SurfacesField As System.Collections.ObjectModel.Collection(Of Surface)

	Public Property Name() As String
	Public Property Number() As Integer
	Public Property Description() As String
	Public Property bRemove() As Boolean
	Public Property GUID() As String
	Public Property bExternal() As Boolean
	Public Property SpaceType() As SpaceType
	Public Property ZoneCategory() As ZoneCategory
	Public Property BuildingAreaType() As BuildingAreaType
	''' <summary>
	''' Returns the localized label for a space type; any value other than the four listed returns
	''' an empty string.
	''' </summary>
	Public Shared Function SpaceTypeToString(st As NPOData.SpaceType) As String
		Dim buf As String = ""

		Dim rm = My.Resources.Resources.ResourceManager

		Select Case st
			Case SpaceType.Ventilated
				buf = rm.GetString("LBL_Ventilated")
			Case SpaceType.Unconditioned
				buf = rm.GetString("LBL_Unconditioned")
			Case SpaceType.Semiheated
				buf = rm.GetString("LBL_SemiHeated")
			Case SpaceType.Conditioned
				buf = rm.GetString("LBL_Conditioned")
		End Select

		Return buf
	End Function

	''' <summary>
	''' Only Residential and NonResidential have labels, so any other value yields empty text.
	''' </summary>
	Public Shared Function ZoneCategoryToString(zc As NPOData.ZoneCategory) As String
		Dim buf As String = ""
		Dim rm = My.Resources.Resources.ResourceManager

		Select Case zc
			Case ZoneCategory.Residential
				buf = rm.GetString("LBL_Residential")
			Case ZoneCategory.NonResidential
				buf = rm.GetString("LBL_NonResidential")
		End Select

		Return buf
	End Function

	''' <summary>
	''' Follows the same one-key-per-value pattern and returns empty text for unlisted types.
	''' </summary>
	Public Shared Function BuildingAreaTypeToString(bat As BuildingAreaType) As String
		Dim rm = My.Resources.Resources.ResourceManager
		Dim buf As String = ""

		Select Case bat
			Case BuildingAreaType.GeneralBuildingAreaType
				buf = rm.GetString("LBL_GeneralBuildingAreaType")
			Case BuildingAreaType.GroceryStore
				buf = rm.GetString("LBL_GroceryStore")
			Case BuildingAreaType.HealthcareOutpatient
				buf = rm.GetString("LBL_HealthcareOutpatient")
			Case BuildingAreaType.Hospital
				buf = rm.GetString("LBL_Hospital")
			Case BuildingAreaType.HotelMotelLessThanOrEqualTo75Rooms
				buf = rm.GetString("LBL_HotelMotelLessThanOrEqualTo75Rooms")
			Case BuildingAreaType.HotelMotelGreaterThan75Rooms
				buf = rm.GetString("LBL_HotelMotelGreaterThan75Rooms")
			Case BuildingAreaType.OfficeLessThanOrEqualTo5000Sqft
				buf = rm.GetString("LBL_OfficeLessThanOrEqualTo5000Sqft")
			Case BuildingAreaType.Office5000To50000Sqft
				buf = rm.GetString("LBL_Office5000To50000Sqft")
			Case BuildingAreaType.OfficeGreaterThan50000Sqft
				buf = rm.GetString("LBL_OfficeGreaterThan50000Sqft")
			Case BuildingAreaType.RestaurantQuickService
				buf = rm.GetString("LBL_RestaurantQuickService")
			Case BuildingAreaType.RestaurantFullService
				buf = rm.GetString("LBL_RestaurantFullService")
			Case BuildingAreaType.RetailStandAlone
				buf = rm.GetString("LBL_RetailStandAlone")
			Case BuildingAreaType.RetailStripMall
				buf = rm.GetString("LBL_RetailStripMall")
			Case BuildingAreaType.SchoolPrimary
				buf = rm.GetString("LBL_SchoolPrimary")
			Case BuildingAreaType.SchoolSecondaryUniversity
				buf = rm.GetString("LBL_SchoolSecondaryUniversity")
			Case BuildingAreaType.WarehouseNonRefrigerated
				buf = rm.GetString("LBL_WarehouseNonRefrigerated")
		End Select

		Return buf
	End Function

	''' <summary>
	''' Returns a fixed fraction for each building area type; for example, GroceryStore gives 0.07
	''' and WarehouseNonRefrigerated gives 0.06. Because wwr starts at 0.4, an unlisted value
	''' returns the same 0.4 as GeneralBuildingAreaType and OfficeGreaterThan50000Sqft. The result
	''' is a Single, so 0.07 is held at single precision and becomes a slightly different value when
	''' widened to Double.
	''' </summary>
	Public Shared Function BuildingAreaTypeToWWR(bat As BuildingAreaType) As Single
		Dim rm = My.Resources.Resources.ResourceManager
		Dim wwr As Single = 0.4

		Select Case bat
			Case BuildingAreaType.GeneralBuildingAreaType
				wwr = 0.4
			Case BuildingAreaType.GroceryStore
				wwr = 0.07
			Case BuildingAreaType.HealthcareOutpatient
				wwr = 0.21
			Case BuildingAreaType.Hospital
				wwr = 0.27
			Case BuildingAreaType.HotelMotelLessThanOrEqualTo75Rooms
				wwr = 0.24
			Case BuildingAreaType.HotelMotelGreaterThan75Rooms
				wwr = 0.34
			Case BuildingAreaType.OfficeLessThanOrEqualTo5000Sqft
				wwr = 0.19
			Case BuildingAreaType.Office5000To50000Sqft
				wwr = 0.31
			Case BuildingAreaType.OfficeGreaterThan50000Sqft
				wwr = 0.4
			Case BuildingAreaType.RestaurantQuickService
				wwr = 0.34
			Case BuildingAreaType.RestaurantFullService
				wwr = 0.24
			Case BuildingAreaType.RetailStandAlone
				wwr = 0.11
			Case BuildingAreaType.RetailStripMall
				wwr = 0.2
			Case BuildingAreaType.SchoolPrimary
				wwr = 0.22
			Case BuildingAreaType.SchoolSecondaryUniversity
				wwr = 0.22
			Case BuildingAreaType.WarehouseNonRefrigerated
				wwr = 0.06
		End Select

		Return wwr
	End Function

	''' <summary>
	''' A reference to a TBD zone object; the constructor does not set it, so it stays Nothing until
	''' assigned.
	''' </summary>
	Public Property tbdZone() As TBD.zone

	Public ReadOnly Property Surfaces() As System.Collections.ObjectModel.Collection(Of NPOData.Surface)
		Get
			Return SurfacesField
		End Get
	End Property

	''' <summary>
	''' Default indexer, so zone(guid) finds a surface by GUID. It rebuilds a dictionary from the
	''' whole collection on every call, which makes each lookup cost time proportional to the number
	''' of surfaces. ToDictionary throws ArgumentException if two surfaces share a GUID and
	''' ArgumentNullException if a GUID is Nothing. An unknown GUID returns Nothing.
	''' </summary>
	Default Public ReadOnly Property [SurfaceByGUID](ByVal GUID As String) As NPOData.Surface
		Get
			Dim res As Surface = Nothing
			Dim _Surfaces As Dictionary(Of String, Surface) = SurfacesField.ToDictionary(Function(z As Surface) z.GUID)
			If _Surfaces.ContainsKey(GUID) Then
				res = _Surfaces(GUID)
			End If

			Return res
		End Get
	End Property

	Public Sub New()
		SurfacesField = New System.Collections.ObjectModel.Collection(Of Surface)
	End Sub

	''' <summary>
	''' Drops the tbdSurface reference from every surface in the given collection and leaves all
	''' other properties unchanged; an empty collection does nothing.
	''' </summary>
	Public Shared Sub ClearSurfaceTBDRefs(ByVal colSurf As System.Collections.ObjectModel.Collection(Of Surface))
		' clear tbdSurface property in all Surfaces in collection
		For Each s As Surface In colSurf
			s.tbdSurface = Nothing
		Next
	End Sub
End Class

Public Class ZoneGroup
	''' <summary>
	''' Created once in the constructor, so Zones always hands out this same collection.
	''' </summary>
	Private ZonesField As System.Collections.ObjectModel.Collection(Of Zone)

	Public Property Name() As String
	Public Property Description() As String
	Public Property bRemove As Boolean
	Public Property SpaceType() As SpaceType
	Public Property ZoneGroupType() As Integer

	Public ReadOnly Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
		Get
			Return ZonesField
		End Get
	End Property

	''' <summary>
	''' Performs the same lookup as Zone's indexer, applied to zones: an unknown GUID returns
	''' Nothing, and a duplicate GUID or one that is Nothing makes the dictionary build throw before
	''' any lookup happens.
	''' </summary>
	Default Public ReadOnly Property [ZoneByGUID](ByVal guid As String) As Zone
		Get
			Dim res As Zone = Nothing
			Dim _zones As Dictionary(Of String, Zone) = ZonesField.ToDictionary(Function(z As Zone) z.GUID)

			If _zones.ContainsKey(guid) Then
				res = _zones(guid)
			End If

			Return res
		End Get
	End Property

	Public Sub New()
		ZonesField = New System.Collections.ObjectModel.Collection(Of Zone)
	End Sub
End Class
