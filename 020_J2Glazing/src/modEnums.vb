''' <summary>
''' Holds the enumerations for the project settings and the orientation sectors, plus converters
''' between them and their display strings. Any text that no converter expects goes to ErrorAndExit,
''' which ends the program.
''' </summary>
Module modEnums

    Public Enum BuildingApplication
        Class3 = 1
        Class9c = 2
        DisplayGlazing = 3
        Other = 4
        ''' <summary>
        ''' NoneSelected is 9 here and 10 in ClimateZone, so the two sentinels must not be compared
        ''' across enums.
        ''' </summary>
        NoneSelected = 9
    End Enum

    Public Enum ClimateZone
        CZ1 = 1
        CZ2 = 2
        CZ3 = 3
        CZ4 = 4
        CZ5 = 5
        CZ6 = 6
        CZ7 = 7
        CZ8 = 8
        NoneSelected = 10
    End Enum

    Public Enum EnergyIndexOption
        A = 1
        B = 2
        NoneSelected = 9
    End Enum

    ''' <summary>
    ''' The compass sectors run clockwise from North as 0 to 7. Internal and NotApplicable sit apart
    ''' from that range, so code that treats sectors as 0 to 7 excludes them.
    ''' </summary>
    Public Enum OrientationSector
        North = 0
        NorthEast = 1
        East = 2
        SouthEast = 3
        South = 4
        SouthWest = 5
        West = 6
        NorthWest = 7
        Internal = 10
        NotApplicable = 20
    End Enum

    ''' <summary>
    ''' Returns the spaced display name, for example NorthEast gives "North East". NotApplicable has
    ''' no name and falls to Case Else, which ends the program, so the empty Return is never
    ''' reached.
    ''' </summary>
    Public Function EnumToStringOrientationSector(ByVal ors As OrientationSector) As String

        Select Case ors
            Case OrientationSector.East
                Return "East"
            Case OrientationSector.North
                Return "North"
            Case OrientationSector.NorthEast
                Return "North East"
            Case OrientationSector.NorthWest
                Return "North West"
            Case OrientationSector.South
                Return "South"
            Case OrientationSector.SouthEast
                Return "South East"
            Case OrientationSector.SouthWest
                Return "South West"
            Case OrientationSector.West
                Return "West"
            Case OrientationSector.Internal
                Return "Internal"
            Case Else
                ErrorAndExit("Unexpected orientation sector")
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Returns an Integer, not a ClimateZone. Only the exact texts "1" to "8" map: "3" gives 3,
    ''' while "CZ3" or " 3" ends the program.
    ''' </summary>
    Public Function StringToEnumClimateZone(ByVal mystring As String) As Integer

        Select Case mystring
            Case "1"
                Return ClimateZone.CZ1
            Case "2"
                Return ClimateZone.CZ2
            Case "3"
                Return ClimateZone.CZ3
            Case "4"
                Return ClimateZone.CZ4
            Case "5"
                Return ClimateZone.CZ5
            Case "6"
                Return ClimateZone.CZ6
            Case "7"
                Return ClimateZone.CZ7
            Case "8"
                Return ClimateZone.CZ8

            Case Else
                ErrorAndExit("Unexpected climate zone")
                Return ClimateZone.NoneSelected
        End Select

    End Function

    ''' <summary>
    ''' The text "None Selected", with its space, is the accepted way to choose no option.
    ''' </summary>
    Public Function StringToEnumEnergyOption(ByVal mystring As String) As EnergyIndexOption

        Select Case mystring
            Case "A"
                Return EnergyIndexOption.A
            Case "B"
                Return EnergyIndexOption.B
            Case "None Selected"
                Return EnergyIndexOption.NoneSelected
            Case Else
                ErrorAndExit("Unexpected energy index option")
        End Select

    End Function

    ''' <summary>
    ''' The texts must match the display strings exactly, for example "Class 9c" and not "Class9c".
    ''' </summary>
    Public Function StringToEnumBuildingApplication(ByVal mystring As String) As BuildingApplication

        Select Case mystring
            Case "Class 3"
                Return BuildingApplication.Class3
            Case "Class 9c"
                Return BuildingApplication.Class9c
            Case "Display Glazing"
                Return BuildingApplication.DisplayGlazing
            Case "Other"
                Return BuildingApplication.Other
            Case "None Selected"
                Return BuildingApplication.NoneSelected
            Case Else
                ErrorAndExit("Unexpected building application")
        End Select

    End Function

End Module
