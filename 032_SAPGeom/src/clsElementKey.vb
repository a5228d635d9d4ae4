''' <summary>
''' Correlation between a TBD building element (by GUID) and the surveyed element: its name, the
''' TBD element type, the SAP type the user picks (or the guess from the TBD type), whether its
''' width is set to zero on re-export, and the values read from its construction.
''' </summary>
Public Class clsElementKey
    Public Property GUID As String = ""
    Public Property Name As String
    Public Property TBDType As Integer = 0
    Public Property SAPType As Integer = sapBEType.NoneSelected
    Public Property Zero As Boolean = False
    Public Property IsUsed As Boolean = False
    Public Property ConstructionName As String = ""
    Public Property UValue As Single = 0
    Public Property UValueInternal As Single = 0
    ' -2 until the construction has been read (see UpdateKeyring); -1 when there is none.
    Public Property KappaValue As Single = -2

    ''' <summary>The SAP type as the text of the grid's type column.</summary>
    Public Property SAPTypeDisplay As String
        Get
            Return EnumToStringBEType(SAPType)
        End Get
        Set(value As String)
            SAPType = StringToEnumBEType(value)
        End Set
    End Property

    ''' <summary>
    ''' Sets SAPType from the TBD building element type.
    ''' </summary>
    Public Sub GuessSAPType()
        Select Case CType(TBDType, TBD.BuildingElementType)
            Case TBD.BuildingElementType.InternalWall, TBD.BuildingElementType.ExternalWall, TBD.BuildingElementType.UndergroundWall
                SAPType = sapBEType.Wall
            Case TBD.BuildingElementType.Roof
                SAPType = sapBEType.Roof
            Case TBD.BuildingElementType.InternalFloor, TBD.BuildingElementType.UndergroundSlab, TBD.BuildingElementType.Ceiling,
                 TBD.BuildingElementType.UndergroundCeiling, TBD.BuildingElementType.RaisedFloor, TBD.BuildingElementType.SlabOnGrade,
                 TBD.BuildingElementType.ExposedFloor
                SAPType = sapBEType.Floor
            Case TBD.BuildingElementType.Glazing, TBD.BuildingElementType.Frame, TBD.BuildingElementType.CurtainWall
                SAPType = sapBEType.Window
            Case TBD.BuildingElementType.RoofLight
                SAPType = sapBEType.RoofWindow
            Case TBD.BuildingElementType.Door, TBD.BuildingElementType.VehicleDoor
                SAPType = sapBEType.SolidDoor
            Case TBD.BuildingElementType.Shade, TBD.BuildingElementType.Null, TBD.BuildingElementType.SolarPanel,
                 TBD.BuildingElementType.Shading_Fixed, TBD.BuildingElementType.Shading_Detached
                SAPType = sapBEType.Ignore
            Case Else
                SAPType = sapBEType.NoneSelected
        End Select
    End Sub
End Class
