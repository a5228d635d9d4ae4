' Defines the enumerations for building element types, placement entities, boundary conditions and
' surface types, plus functions that convert them to and from text and from the TBD library's
' element type. Parsing lowercases the input and matches fixed names. Unknown names are passed to
' error routines, after which a value of 0 is returned; 0 matches no named member of OBC or ST.
' The writers name only the basic members and return "Error" after reporting anything else.
Option Explicit On
Option Infer Off
Option Strict On


Module modEnums
    ''' <summary>
    ''' No explicit values are given, so members number from 0 in declaration order (NOBETYPE = 0 up
    ''' to VEHICLEDOOR = 20). Inserting a member renumbers every member after it.
    ''' </summary>
    Public Enum T3DBET
        NOBETYPE
        INTERNALWALL
        EXTERNALWALL
        ROOFELEMENT
        INTERNALFLOOR
        SHADEELEMENT 'virtual construction
        UNDERGROUNDWALL
        UNDERGROUNDSLAB
        CEILING
        UNDERGROUNDCEILING 'ceiling and underground-roof
        RAISEDFLOOR
        SLABONGRADE
        GLAZING
        ROOFLIGHT
        DOORELEMENT
        FRAMEELEMENT
        CURTAINWALL
        NULLELEMENT
        SOLARPANEL
        EXPOSEDFLOOR
        VEHICLEDOOR
    End Enum

    ''' <summary>
    ''' Also numbered from 0 in declaration order, so WALLENTITY = 0 and WALLFULLHEIGHT = 6.
    ''' </summary>
    Public Enum T3DWP
        WALLENTITY
        ROOFENTITY
        WALLFLOORLEVEL
        GROUPENTITY
        FLOORENTITY
        IMPORTED3DENTITY
        WALLFULLHEIGHT
    End Enum

    ''' <summary>
    ''' Boundary condition (OBC) enumeration.
    ''' </summary>
    Public Enum OBC
        Adiabatic = 1
        Ground = 2
        Outdoors = 3
        Surface = 4
        Zone = 5
        OtherSideCoefficients = 51
        OtherSideConditionsModel = 52
        ''' <summary>
        ''' These aliases share values with earlier members, so OUTSIDE equals Outdoors and a Select
        ''' Case cannot tell them apart. EnumToStringOBC writes OUTSIDE as "Outdoors".
        ''' </summary>
        OUTSIDE = Outdoors
        INTERZONE = Surface
        OTHERSIDECOEFS = OtherSideCoefficients
    End Enum

    ''' <summary>
    ''' Basic string to OBC function.
    ''' </summary>
    ''' <param name="PM">PM</param>
    ''' <param name="str">String</param>
    ''' <returns>OBC enumerated type</returns>
    ''' <remarks>
    ''' Errors must be fatal, as we cannot continue with unknown boundary conditions.
    ''' </remarks>
    Public Function StringToEnumOBC(ByVal PM As clsProjectManager, ByVal str As String) As OBC
        Dim strLCase As String
        ' Invariant lowercasing makes the match case-insensitive in any locale, so "OUTDOORS" and
        ' "Outdoors" both give OBC.Outdoors. A Nothing str throws here before any case is tried.
        strLCase = str.ToLowerInvariant
        Select Case strLCase
            Case "adiabatic"
                Return OBC.Adiabatic
            Case "ground"
                Return OBC.Ground
            Case "outdoors"
                Return OBC.Outdoors
            Case "surface"
                Return OBC.Surface
            Case "zone"
                Return OBC.Zone
            Case "othersidecoefficients"
                Return OBC.OtherSideCoefficients
            Case "othersideconditionsmodel"
                Return OBC.OtherSideConditionsModel
            ' Every ground-calculation variant collapses to OBC.Ground. The specific method name
            ' survives only in the debug message, not in the result.
            Case "groundfcfactormethod", "groundbasementpreprocessoraveragewall", "groundbasementpreprocessoraveragefloor",
             "groundslabpreprocessorperimeter", "groundslabpreprocessorcore", "groundslabpreprocessoraverage",
             "groundbasementpreprocessorlowerwall", "groundbasementpreprocessorupperwall", "foundation"
                DBGMSG(PM, "DEBUG MESSAGE: Surface boundary condition: " & str)
                Return OBC.Ground
            Case Else
                ' This path still needs a return value. CType(0, OBC) yields 0, which is no named
                ' member, so callers can't mistake it for a real boundary condition.
                ErrorAndExit(PM, FmtStr("FMT_UnrecognisedOBC", str), "0154")
                Return CType(0, OBC)
        End Select
    End Function

    ''' <summary>
    ''' Use this to output in human-readable form
    ''' </summary>
    ''' <param name="PM">PM</param>
    ''' <param name="en">OBC enumerated type</param>
    ''' <returns>Human readable string of OBC enumerated type</returns>
    Public Function EnumToStringOBC(ByVal PM As clsProjectManager, ByVal en As OBC) As String
        ' Only five values have names here. OtherSideCoefficients (51), OtherSideConditionsModel
        ' (52) and the OTHERSIDECOEFS alias fall to Case Else. As a result,
        ' "othersidecoefficients" parses but cannot be written back.
        Select Case en
            Case OBC.Adiabatic
                Return "Adiabatic"
            Case OBC.Ground
                Return "Ground"
            Case OBC.Outdoors
                Return "Outdoors"
            Case OBC.Surface
                Return "Surface"
            Case OBC.Zone
                Return "Zone"
            Case Else
                ErrorOhHeckExport(PM, "0155") '@ Unrecognised boundary condition type. Unable to write to IDFs/IDs.
        End Select
        ' Reached only when Case Else ran, since every named case returns first.
        Return "Error"
    End Function

    ''' <summary>
    ''' Surface type enumeration.
    ''' </summary>
    Public Enum ST
        ''' <summary>
        ''' Surface types run from 1 to 4. The link types start at 51, leaving a gap, so the two
        ''' groups never overlap.
        ''' </summary>
        Ceiling = 1
        Floor = 2
        Roof = 3
        Wall = 4

        'Link types
        Link_Fail = 51
        Link_Good = 52
        Link_Ignore = 53
        Link_No = 54
        Link_Rough = 55
    End Enum

    ''' <summary>
    ''' Accepts only the four surface names, matched case-insensitively. Link_* members can never
    ''' come from text. Anything else goes to ErrorAndExit with code "0156" and then returns 0.
    ''' </summary>
    Public Function StringToEnumST(ByVal PM As clsProjectManager, ByVal str As String) As ST
        Dim strLCase As String = str.ToLowerInvariant
        Select Case strLCase
            Case "ceiling"
                Return ST.Ceiling
            Case "floor"
                Return ST.Floor
            Case "roof"
                Return ST.Roof
            Case "wall"
                Return ST.Wall
            Case Else
                modMisc.ErrorAndExit(PM, modMisc.FmtStr("FMT_UnrecognisedST", str), "0156")
                Return CType(0, ST)
        End Select
    End Function

    ''' <summary>
    ''' Mirrors StringToEnumST. Link_* values and 0 reach Case Else, are reported with code "0157",
    ''' and yield "Error".
    ''' </summary>
    Public Function EnumToStringST(ByVal PM As clsProjectManager, ByVal en As ST) As String
        Select Case en
            Case ST.Ceiling
                Return "Ceiling"
            Case ST.Floor
                Return "Floor"
            Case ST.Roof
                Return "Roof"
            Case ST.Wall
                Return "Wall"
            Case Else
                modMisc.ErrorOhHeckExport(PM, "0157")
        End Select
        Return "Error"
    End Function

#Region "Convert enums between programs"
    'Enum conversion
    Public Function EnumsBETypeTBDtoTas3D(ByVal o As TBD.BuildingElementType) As T3DBET
        ' Most names differ between the two libraries; for example, Door maps to DOORELEMENT and
        ' Shade to SHADEELEMENT. Any TBD value not listed falls to Case Else and becomes NOBETYPE,
        ' which is the same result as NoType, so the two cannot be told apart afterwards.
        Select Case o
            Case TBD.BuildingElementType.Ceiling
                Return T3DBET.CEILING
            Case TBD.BuildingElementType.CurtainWall
                Return T3DBET.CURTAINWALL
            Case TBD.BuildingElementType.Door
                Return T3DBET.DOORELEMENT
            Case TBD.BuildingElementType.ExposedFloor
                Return T3DBET.EXPOSEDFLOOR
            Case TBD.BuildingElementType.ExternalWall
                Return T3DBET.EXTERNALWALL
            Case TBD.BuildingElementType.Frame
                Return T3DBET.FRAMEELEMENT
            Case TBD.BuildingElementType.Glazing
                Return T3DBET.GLAZING
            Case TBD.BuildingElementType.InternalFloor
                Return T3DBET.INTERNALFLOOR
            Case TBD.BuildingElementType.InternalWall
                Return T3DBET.INTERNALWALL
            Case TBD.BuildingElementType.NoType
                Return T3DBET.NOBETYPE
            Case TBD.BuildingElementType.Null
                Return T3DBET.NULLELEMENT
            Case TBD.BuildingElementType.RaisedFloor
                Return T3DBET.RAISEDFLOOR
            Case TBD.BuildingElementType.Roof
                Return T3DBET.ROOFELEMENT
            Case TBD.BuildingElementType.RoofLight
                Return T3DBET.ROOFLIGHT
            Case TBD.BuildingElementType.Shade
                Return T3DBET.SHADEELEMENT
            Case TBD.BuildingElementType.SlabOnGrade
                Return T3DBET.SLABONGRADE
            Case TBD.BuildingElementType.SolarPanel
                Return T3DBET.SOLARPANEL
            Case TBD.BuildingElementType.UndergroundCeiling
                Return T3DBET.UNDERGROUNDCEILING
            Case TBD.BuildingElementType.UndergroundSlab
                Return T3DBET.UNDERGROUNDSLAB
            Case TBD.BuildingElementType.UndergroundWall
                Return T3DBET.UNDERGROUNDWALL
            Case TBD.BuildingElementType.VehicleDoor
                Return T3DBET.VEHICLEDOOR
            Case Else
                Return T3DBET.NOBETYPE
        End Select
    End Function

#End Region
End Module
