' Turns enumeration values and resource keys into display text from the project's resource table,
' and checks whether a file can be opened exclusively. Every text lookup goes through the single
' ResourceManager held in rm, so the text follows the current UI culture of the calling thread.
' The enum converters map each listed value to a fixed key and return an empty string for values
' they do not list. The FmtStr overloads fetch a resource by key and substitute up to four
' arguments into its numbered placeholders.
Imports Microsoft.VisualBasic
Imports System.Resources
Imports System.IO

Public Module Functions
	''' <summary>
	''' One resource manager serves every lookup in this module and is initialized the first time
	''' the module is used.
	''' </summary>
	Private rm As ResourceManager = My.Resources.Resources.ResourceManager
	''' <summary>
	''' Maps a TBD building element type to its localized label through one fixed key per value. If
	''' a key is missing from the resources, ResourceManager.GetString returns Nothing rather than
	''' throwing, so callers can receive Nothing as well as text.
	''' </summary>
	Public Function TasBETypeToText(ByVal beType As TBD.BuildingElementType) As String
		Dim res As String

		Select Case beType
			Case TBD.BuildingElementType.InternalCeiling
				res = rm.GetString("LBL_TBDBE_INTERNALCEILING")
			Case TBD.BuildingElementType.CurtainWall
				res = rm.GetString("LBL_TBDBE_CURTAINWALL")
			Case TBD.BuildingElementType.Door
				res = rm.GetString("LBL_TBDBE_DOOR")
			Case TBD.BuildingElementType.ExposedFloor
				res = rm.GetString("LBL_TBDBE_EXPOSEDFLOOR")
			Case TBD.BuildingElementType.ExternalWall
				res = rm.GetString("LBL_TBDBE_EXTERNALWALL")
			Case TBD.BuildingElementType.Frame
				res = rm.GetString("LBL_TBDBE_FRAME")
			Case TBD.BuildingElementType.Glazing
				res = rm.GetString("LBL_TBDBE_GLAZING")
			Case TBD.BuildingElementType.InternalFloor
				res = rm.GetString("LBL_TBDBE_INTERNALFLOOR")
			Case TBD.BuildingElementType.InternalWall
				res = rm.GetString("LBL_TBDBE_INTERNALWALL")
			Case TBD.BuildingElementType.NoBEType
				res = rm.GetString("LBL_TBDBE_NOBETYPE")
			Case TBD.BuildingElementType.Null
				res = rm.GetString("LBL_TBDBE_NULL")
			Case TBD.BuildingElementType.RaisedFloor
				res = rm.GetString("LBL_TBDBE_RAISEDFLOOR")
			Case TBD.BuildingElementType.Roof
				res = rm.GetString("LBL_TBDBE_ROOF")
			Case TBD.BuildingElementType.Rooflight
				res = rm.GetString("LBL_TBDBE_ROOFLIGHT")
			Case TBD.BuildingElementType.Shade
				res = rm.GetString("LBL_TBDBE_SHADE")
			Case TBD.BuildingElementType.SlabOnGrade
				res = rm.GetString("LBL_TBDBE_SLABONGRADE")
			Case TBD.BuildingElementType.SolarPVPanel
				res = rm.GetString("LBL_TBDBE_SOLARPVPANEL")
			Case TBD.BuildingElementType.UndergroundCeiling
				res = rm.GetString("LBL_TBDBE_UNDERGROUNDCEILING")
			Case TBD.BuildingElementType.UndergroundSlab
				res = rm.GetString("LBL_TBDBE_UNDERGROUNDSLAB")
			Case TBD.BuildingElementType.UndergroundWall
				res = rm.GetString("LBL_TBDBE_UNDERGROUNDWALL")
			Case TBD.BuildingElementType.VehicleDoor
				res = rm.GetString("LBL_TBDBE_VEHICLEDOOR")
			' Values outside the listed cases, such as an arbitrary integer cast to the enum, give
			' an empty string rather than Nothing.
			Case Else
				res = ""
		End Select

		Return res
	End Function

	''' <summary>
	''' Uses the same pattern for component types, but res starts as an empty string, so a value not
	''' listed below falls through the Select and returns empty text.
	''' </summary>
	Public Function BEComponentTypeToText(ByVal beType As NPOData.ComponentType) As String
		Dim res As String = ""

		Select Case beType
			Case ComponentType.Roofs_InsulationEntirelyAboveDeck
				res = rm.GetString("LBL_RoofsInsulationEntirelyAboveDeck")
			Case ComponentType.Roofs_MetalBuilding
				res = rm.GetString("LBL_RoofsMetalBuilding")
			Case ComponentType.Roofs_AtticAndOther
				res = rm.GetString("LBL_RoofsAtticAndOther")
			Case ComponentType.WallsAboveGrade_Mass
				res = rm.GetString("LBL_WallsAboveGradeMass")
			Case ComponentType.WallsAboveGrade_MetalBuilding
				res = rm.GetString("LBL_WallsAboveGradeMetalBuilding")
			Case ComponentType.WallsAboveGrade_SteelFramed
				res = rm.GetString("LBL_WallsAboveGradeSteelFramed")
			Case ComponentType.WallsAboveGrade_WoodFramedAndOther
				res = rm.GetString("LBL_WallsAboveGradeWoodFramedAndOther")
			Case ComponentType.WallsBelowGrade_BelowGradeWall
				res = rm.GetString("LBL_WallsBelowGradeBelowGradeWall")
			Case ComponentType.Floors_Mass
				res = rm.GetString("LBL_FloorsMass")
			Case ComponentType.Floors_SteelJoist
				res = rm.GetString("LBL_FloorsSteelJoist")
			Case ComponentType.Floors_WoodFramedAndOther
				res = rm.GetString("LBL_FloorsWoodFramedAndOther")
			Case ComponentType.SlabOnGradeFloors_Unheated
				res = rm.GetString("LBL_SlabOnGradeFloorsUnheated")
			Case ComponentType.SlabOnGradeFloors_Heated
				res = rm.GetString("LBL_SlabOnGradeFloorsHeated")
			Case ComponentType.OpaqueDoors_Swinging
				res = rm.GetString("LBL_OpaqueDoorsSwinging")
			Case ComponentType.OpaqueDoors_NonSwinging
				res = rm.GetString("LBL_OpaqueDoorsNonswinging")
			Case ComponentType.VerticalGlazing_NonMetalFraming_All
				res = rm.GetString("LBL_VerticalGlazingNonmetalFramingAll")
			Case ComponentType.VerticalGlazing_MetalFraming_CurtainWall_StoreFront
				res = rm.GetString("LBL_VerticalGlazingMetalFramingCurtainWallStoreFront")
			Case ComponentType.VerticalGlazing_MetalFraming_EntranceDoor
				res = rm.GetString("LBL_VerticalGlazingMetalFramingEntranceDoor")
			Case ComponentType.VerticalGlazing_MetalFraming_AllOther
				res = rm.GetString("LBL_VerticalGlazingMetalFramingAllOther")
			Case ComponentType.SkylightWithCurb_Glass
				res = rm.GetString("LBL_SkylightWithCurbGlass")
			Case ComponentType.SkylightWithCurb_Plastic
				res = rm.GetString("LBL_SkylightWithCurbPlastic")
			Case ComponentType.SkylightWithoutCurb_All
				res = rm.GetString("LBL_SkylightWithoutCurbAll")
			Case ComponentType.Unassigned
				' Unassigned has its own label, which keeps it distinct from an unlisted value
				' that yields empty text.
				res = rm.GetString("LBL_DashUnassignedDash")
		End Select

		Return res
	End Function
	''' <summary>
	''' Returns True when the file cannot be opened for reading with FileShare.None, for example
	''' when another handle already holds it. Every exception is caught, so a missing file, a bad
	''' path or denied access also returns True, not only a sharing conflict.
	''' </summary>
	Public Function IsFileOpen(ByVal filename As String) As Boolean

		' Try to open the file and return boolean.

		Try

			' If this code throws an exception
			' then the file is not accessible.

			Dim fs As FileStream = File.Open(filename, FileMode.Open, FileAccess.Read, FileShare.None)
			' The probe handle must be closed at once, or this check would itself keep the file
			' locked and later opens would fail.
			fs.Close()
			Return False

		Catch ex As Exception

			' The message goes only to the console, so the caller sees nothing but the Boolean
			' result.
			Console.WriteLine("File: " & filename & " already open...")

			Return True 'file already open

		End Try

	End Function

	''' <summary>
	''' Returns the raw resource text for the key, or Nothing if the key is absent.
	''' </summary>
	Public Function FmtStr(ResourceString As String) As String
		Return rm.GetString(ResourceString)
	End Function

	''' <summary>
	''' Fills placeholder {0} with InsertString; a resource reading Saved {0} with the argument
	''' a.txt gives Saved a.txt. A missing key passes Nothing to String.Format, which throws
	''' ArgumentNullException, and a placeholder index beyond the supplied arguments throws
	''' FormatException.
	''' </summary>
	Public Function FmtStr(ResourceString As String, InsertString As String) As String
		Return String.Format(rm.GetString(ResourceString), InsertString)
	End Function

	''' <summary>
	''' The remaining overloads differ only in how many arguments they take: each argument fills the
	''' placeholder of its position, and String.Format ignores arguments that the text never
	''' references.
	''' </summary>
	Public Function FmtStr(ResourceString As String, InsertString1 As String, InsertString2 As String) As String
		Return String.Format(rm.GetString(ResourceString), InsertString1, InsertString2)
	End Function

	Public Function FmtStr(ResourceString As String, InsertString1 As String, InsertString2 As String, InsertString3 As String) As String
		Return String.Format(rm.GetString(ResourceString), InsertString1, InsertString2, InsertString3)
	End Function

	Public Function FmtStr(ResourceString As String, InsertString1 As String, InsertString2 As String, InsertString3 As String, InsertString4 As String) As String
		Return String.Format(rm.GetString(ResourceString), InsertString1, InsertString2, InsertString3, InsertString4)
	End Function


End Module
