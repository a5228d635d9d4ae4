' Models a building as an XML document root. readXML and writeXML move the whole object to and
' from a UTF-8 file with XmlSerializer. The serializer sees building elements, zone groups and
' zones only through the array properties BuildingElements, ZoneGroups and Zones, whose setters
' refill the collection fields the rest of the code works with. CalcWeightedUValue reads
' BECollection and rebuilds WeightedUValueCollection with area-weighted U-value summaries, so it
' is meaningful only after elements have been loaded or added. The lamp helpers are fixed lookup
' tables, and the NCM functions forward an ID to a module chosen by NCMVersion.
Option Strict On

Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' Registers the class for COM with the three identifiers below and binds XML output to the schema
''' namespace given in XmlType and XmlRoot. A file whose root element is in a different namespace
''' will not deserialize into this type.
''' </summary>
<ComClass(Building.ClassId, Building.InterfaceId, Building.EventsId)> _
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42")> _
<DebuggerStepThrough()> _
<System.ComponentModel.DesignerCategory("code")> _
<Xml.Serialization.XmlType([Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
<Xml.Serialization.XmlRoot([Namespace]:="http://www.cydafen.net/GeneratorData.xsd", IsNullable:=False)> _
Public Class Building

    ''' <summary>
    ''' Fixed COM identifiers used by the ComClass attribute. COM clients bind to these values, so
    ''' changing one makes the class appear as a different COM type.
    ''' </summary>
    Public Const ClassId As String = "1ab98cd1-e879-4877-8b7a-dc01169ea80c"
    Public Const InterfaceId As String = "9355166b-3cf7-455f-baf7-977c6007f480"
    Public Const EventsId As String = "7f4f4485-016a-4585-bf57-91ca7a6b89d8"

    ''' <summary>
    ''' Returns a new Building read from strPath and leaves Me untouched, so callers must use the
    ''' returned object. If deserialization fails, the result is an otherwise default Building with
    ''' ErrorNumber -1 and the exception text in ErrorMessage. The file is opened before the Try, so
    ''' a missing or locked path raises to the caller instead of setting ErrorNumber.
    ''' </summary>
    Public Function readXML(ByVal strPath As String) As Building
        Dim myBuilding As New Building, myObj As New Object
        Dim xs As XmlSerializer = New XmlSerializer(GetType(Building))
        ' FileShare.Read lets other readers open the file at the same time, but blocks writers
        ' until the stream is closed.
        Dim fr As New FileStream(strPath, FileMode.Open, FileAccess.Read, FileShare.Read)
        ' Decodes as UTF-8, the same encoding writeXML uses when saving.
        Dim sr As New StreamReader(fr, System.Text.Encoding.UTF8)

        ' These values sit on the fallback object only. They are what the caller sees when
        ' Deserialize throws, because a successful call replaces myBuilding entirely.
        myBuilding.ErrorNumber = 0
        myBuilding.ErrorMessage = ""

        Try
            ' On success the deserialized instance takes ErrorNumber and ErrorMessage from field
            ' defaults (0 and Nothing), since both are XmlIgnore. Test ErrorNumber rather than
            ' comparing ErrorMessage with an empty string.
            myBuilding = DirectCast(xs.Deserialize(sr), Building)
        Catch ex As Exception
            ' -1 is the only failure code set here; every exception type, including schema
            ' mismatches reported by the serializer, is folded into this one value.
            myBuilding.ErrorNumber = -1
            myBuilding.ErrorMessage = ex.Message
        End Try

        ' Runs after the Try in both outcomes. It closes the reader first and then the file
        ' stream, so the file is released before returning.
        sr.Close()
        sr.Dispose()
        fr.Close()
        fr.Dispose()

        ' The caller receives either the deserialized object or the fallback carrying the error
        ' fields.
        Return myBuilding
    End Function

    ''' <summary>
    ''' Writes this object to strPath, creating the file or truncating an existing one, and holds it
    ''' with FileShare.None while writing. Only members not marked XmlIgnore are written, so
    ''' summaries and errors never reach the file, and the collections reach it only through the
    ''' BuildingElements, ZoneGroups and Zones arrays. Exceptions from opening or serializing are
    ''' not caught and go to the caller.
    ''' </summary>
    Public Sub writeXML(ByVal strPath As String)
        Dim xs As New XmlSerializer(GetType(Building))
        Dim fw As New FileStream(strPath, FileMode.Create, FileAccess.ReadWrite, FileShare.None)
        Dim sw As New StreamWriter(fw, System.Text.Encoding.UTF8)
        ' The serializer calls each array getter here, so the file reflects the collections'
        ' contents at this moment.
        xs.Serialize(sw, Me)
        ' Closing the writer flushes its buffered text into fw. This must happen before the stream
        ' itself is closed, or the tail of the XML would not be written.
        sw.Close()
        sw.Dispose()
        sw = Nothing
        fw.Close()
        fw.Dispose()

    End Sub

    ''' <summary>
    ''' Looks up a fixed figure for a lamp type from one of two tables: commercial when bCommercial
    ''' is True, domestic otherwise. Any type without a Case in the chosen table returns the
    ''' starting value of 28. That covers UserDefined in both tables, and Tungsten and FluorCompact
    ''' in the domestic one. For example, T8FluorHaloHigh gives 3.8 commercially and 3.0
    ''' domestically.
    ''' </summary>
    Public Function GetLampEfficiency(ByVal lType As ZoneLampType, ByVal bCommercial As Boolean) As Single

        Dim fEfficiency As Single

        ' Default for unmatched types; the explicit Tungsten and DontKnow cases below set this
        ' same value.
        fEfficiency = 28.0F

        If bCommercial = True Then
            'commercial
            Select Case lType
                Case ZoneLampType.Tungsten
                    fEfficiency = 28
                Case ZoneLampType.FluorCompact
                    fEfficiency = 4.6F
                Case ZoneLampType.T12FluorHaloLow
                    fEfficiency = 5.0F
                Case ZoneLampType.T8FluorHaloLow
                    fEfficiency = 4.4F
                Case ZoneLampType.T8FluorHaloHigh
                    fEfficiency = 3.8F
                Case ZoneLampType.T8FluorTriHigh
                    fEfficiency = 3.4F
                Case ZoneLampType.MetalHalide
                    fEfficiency = 5.5F
                Case ZoneLampType.HPMercury
                    fEfficiency = 7.6F
                Case ZoneLampType.HPSodium
                    fEfficiency = 4.5F
                Case ZoneLampType.T5FluorTriHigh
                    fEfficiency = 3.3F
                Case ZoneLampType.FluorNoDetails
                    fEfficiency = 5.0F
                Case ZoneLampType.DontKnow
                    fEfficiency = 28
            End Select

        Else
            'domestic
            Select Case lType
                ' The domestic table has no Tungsten or FluorCompact entries, so both fall back to
                ' 28. FluorNoDetails and DontKnow match their commercial values.
                Case ZoneLampType.T12FluorHaloLow
                    fEfficiency = 3.9F
                Case ZoneLampType.T8FluorHaloLow
                    fEfficiency = 3.4F
                Case ZoneLampType.T8FluorHaloHigh
                    fEfficiency = 3.0F
                Case ZoneLampType.T8FluorTriHigh
                    fEfficiency = 2.6F
                Case ZoneLampType.MetalHalide
                    fEfficiency = 4.1F
                Case ZoneLampType.HPMercury
                    fEfficiency = 5.7F
                Case ZoneLampType.HPSodium
                    fEfficiency = 3.3F
                Case ZoneLampType.T5FluorTriHigh
                    fEfficiency = 2.6F
                Case ZoneLampType.FluorNoDetails
                    fEfficiency = 5.0F
                Case ZoneLampType.DontKnow
                    fEfficiency = 28
            End Select
        End If

        Return fEfficiency

    End Function

    ''' <summary>
    ''' Maps a lamp type to its display label. UserDefined has a label here even though
    ''' GetLampEfficiency has no entry for it. Any value outside the listed cases returns an empty
    ''' string.
    ''' </summary>
    Public Function LampTypeToText(ByVal lType As ZoneLampType) As String

        Dim strText As String = ""

        Select Case lType
            Case ZoneLampType.UserDefined
                strText = "User defined"
            Case ZoneLampType.Tungsten
                strText = "Tungsten lamp"
            Case ZoneLampType.FluorCompact
                strText = "Fluorescent - compact"
            Case ZoneLampType.T12FluorHaloLow
                strText = "T12 Fluorescent - halophosphate - low frequency ballast"
            Case ZoneLampType.T8FluorHaloLow
                strText = "T8 Fluorescent - halophosphate - low frequency ballast"
            Case ZoneLampType.T8FluorHaloHigh
                strText = "T8 Fluorescent - halophosphate - high frequency ballast"
            Case ZoneLampType.T8FluorTriHigh
                strText = "T8 Fluorescent - triphosphor - high frequency ballast"
            Case ZoneLampType.MetalHalide
                strText = "Metal Halide"
            Case ZoneLampType.HPMercury
                strText = "High Pressure Mercury"
            Case ZoneLampType.HPSodium
                strText = "High Pressure Sodium"
            Case ZoneLampType.T5FluorTriHigh
                strText = "T5 Fluorescent - triphosphor-coated - high frequency ballast"
            Case ZoneLampType.FluorNoDetails
                strText = "Fluorescent (no details)"
            Case ZoneLampType.DontKnow
                strText = "Don't know"
        End Select

        Return strText

    End Function

    ''' <summary>
    ''' Rebuilds WeightedUValueCollection from the current BECollection. Each element adds its area,
    ''' and its area times U-value, to the summary for its group, and the group's WeightedUValue is
    ''' the running ratio of those two sums. Each group also keeps the highest U-value seen and the
    ''' name of the surface that produced it. Glazing and doors are judged by pane and frame
    ''' together where the names pair up. The last summary combines the seven group sums into one
    ''' building-wide figure.
    ''' </summary>
    Public Sub CalcWeightedUValue()

        ' Any runtime error in the method makes execution continue at the next statement. Errors
        ' therefore never reach the caller, and the summaries keep whatever had been accumulated.
        On Error Resume Next
        Dim myWallCol As New WeightedUValueObj
        Dim myFloorCol As New WeightedUValueObj
        Dim myRoofCol As New WeightedUValueObj
        Dim myWindowCol As New WeightedUValueObj
        Dim myPedestrianCol As New WeightedUValueObj
        Dim myVehicleCol As New WeightedUValueObj
        Dim myHighUsageCol As New WeightedUValueObj
        Dim myAllCol As New WeightedUValueObj
        Dim mySkyLightCol As New WeightedUValueObj
        Dim myInternalDoorCol As New WeightedUValueObj
        Dim i As Integer
        Dim j As Integer
        Dim sFrameName As String
        Dim sName As String
        Dim be As BuildingElement
        Dim pane As BuildingElement
        Dim frame As BuildingElement
        Dim dTotalArea As Double
        Dim dTotalAreaUv As Double
        Dim dUVal As Double

        ' Removes the previous summaries, working from the end backwards, so repeated calls do not
        ' stack a new set on top of the old one.
        For i = (Me.WeightedUValueCollection.Count) To 0 Step -1
            Dim wv As WeightedUValueObj = Me.WeightedUValueCollection.Item(i)
            Me.WeightedUValueCollection.Remove(wv)

        Next

        ' Insertion order fixes the positions: walls, floors, roofs, windows, pedestrian doors,
        ' vehicle doors, high-usage doors, then all elements. Each summary also stores its Type,
        ' set below, so readers can find it without relying on position.
        Me.WeightedUValueCollection.Add(myWallCol)
        Me.WeightedUValueCollection.Add(myFloorCol)
        Me.WeightedUValueCollection.Add(myRoofCol)
        Me.WeightedUValueCollection.Add(myWindowCol)
        Me.WeightedUValueCollection.Add(myPedestrianCol)
        Me.WeightedUValueCollection.Add(myVehicleCol)
        Me.WeightedUValueCollection.Add(myHighUsageCol)
        Me.WeightedUValueCollection.Add(myAllCol)

        ' These placeholder names stay only when no element of that group raises MaxUValue, so a
        ' report shows them for empty groups.
        myWallCol.MaxSurfName = "No walls in project"
        myWallCol.Type = WeightedUValueObjType.Wall
        myFloorCol.MaxSurfName = "No floors in project"
        myFloorCol.Type = WeightedUValueObjType.Floor
        myRoofCol.MaxSurfName = "No roofs in project"
        myRoofCol.Type = WeightedUValueObjType.Roof
        myWindowCol.MaxSurfName = "No windows or rooflights in project"
        myWindowCol.Type = WeightedUValueObjType.Windows
        myPedestrianCol.MaxSurfName = "No personal doors in project"
        myPedestrianCol.Type = WeightedUValueObjType.PedestrianDoors
        myVehicleCol.MaxSurfName = "No vehicle doors in project"
        myVehicleCol.Type = WeightedUValueObjType.VehicleAccessDoors
        myHighUsageCol.MaxSurfName = "No high usage entrance doors in project"
        myHighUsageCol.Type = WeightedUValueObjType.HighUsageEntranceDoors
        ' NA because the combined summary never tracks a maximum surface.
        myAllCol.MaxSurfName = "NA"
        myAllCol.Type = WeightedUValueObjType.AllElements

        i = 0
        ' Walks BECollection by index until the first entry that is Nothing. Element types with no
        ' Case below add to no summary, including the combined one.
        While BECollection(i) IsNot Nothing
            be = BECollection(i)

            Select Case be.Type
                Case BuildingElementType.Walls
                    ' Strict less-than means that when two surfaces have equal U-values, the one
                    ' met first keeps the name.
                    If myWallCol.MaxUValue < be.UValue Then
                        myWallCol.MaxUValue = be.UValue
                        myWallCol.MaxSurfName = be.Name
                    End If
                    ' Recomputing the ratio on every element keeps WeightedUValue current, and
                    ' after the last wall it equals sum(U×A)/sum(A). Example: walls with areas 10
                    ' and 30 and U-values 0.3 and 0.5 give (3 + 15) / 40 = 0.45.
                    myWallCol.TotalArea = myWallCol.TotalArea + be.Area
                    myWallCol.TotalWeightedUValue = myWallCol.TotalWeightedUValue + (be.UValue * be.Area)
                    myWallCol.WeightedUValue = myWallCol.TotalWeightedUValue / myWallCol.TotalArea

                ' Floors follow the same maximum and running-average pattern as walls.
                Case BuildingElementType.Floors
                    If myFloorCol.MaxUValue < be.UValue Then
                        myFloorCol.MaxUValue = be.UValue
                        myFloorCol.MaxSurfName = be.Name
                    End If
                    myFloorCol.TotalArea = myFloorCol.TotalArea + be.Area
                    myFloorCol.TotalWeightedUValue = myFloorCol.TotalWeightedUValue + (be.UValue * be.Area)
                    myFloorCol.WeightedUValue = myFloorCol.TotalWeightedUValue / myFloorCol.TotalArea

                ' Roofs follow the same pattern again, into their own summary.
                Case BuildingElementType.Roofs
                    If myRoofCol.MaxUValue < be.UValue Then
                        myRoofCol.MaxUValue = be.UValue
                        myRoofCol.MaxSurfName = be.Name
                    End If
                    myRoofCol.TotalArea = myRoofCol.TotalArea + be.Area
                    myRoofCol.TotalWeightedUValue = myRoofCol.TotalWeightedUValue + (be.UValue * be.Area)
                    myRoofCol.WeightedUValue = myRoofCol.TotalWeightedUValue / myRoofCol.TotalArea

                ' All four glazed types feed one summary. For the maximum, an element ending in
                ' -pane is combined with its matching -frame element, and an element with neither
                ' suffix is judged on its own U-value. Elements ending in -frame, and elements
                ' named Null, never set the maximum themselves.
                Case BuildingElementType.Windows, BuildingElementType.Rooflights, BuildingElementType.RoofWindows, BuildingElementType.CurtainWalling

                    'determine if panes or frame and find matching element
                    If Me.BECollection(i).Name <> "Null" And Right(Me.BECollection(i).Name, 6) <> "-frame" And Right(Me.BECollection(i).Name, 5) = "-pane" Then
                        'pane
                        sFrameName = Left(Me.BECollection(i).Name, Len(Me.BECollection(i).Name) - 5)

                        'find frame
                        j = 0
                        ' Scans the whole collection for an element named with the pane's stem
                        ' plus -frame. The area-weighted U-value of the pair is compared with the
                        ' current maximum, and if higher, the stem without its suffix becomes
                        ' MaxSurfName.
                        While BECollection(j) IsNot Nothing
                            If Me.BECollection(j).Name = sFrameName & "-frame" Then
                                pane = be
                                frame = Me.BECollection(j)
                                dTotalArea = be.Area + frame.Area
                                ' Example: Win1-pane with area 2 and U 1.2, and Win1-frame with
                                ' area 0.5 and U 2.2, give (2.4 + 1.1) / 2.5 = 1.4, recorded as
                                ' Win1 if it exceeds the current maximum.
                                dTotalAreaUv = (be.UValue * be.Area) + (frame.UValue * frame.Area)
                                dUVal = dTotalAreaUv / dTotalArea

                                sName = sFrameName
                                If myWindowCol.MaxUValue < dUVal Then
                                    myWindowCol.MaxUValue = dUVal
                                    myWindowCol.MaxSurfName = sName

                                End If

                            End If

                            ' The scan does not stop at a match, so if several elements carry the
                            ' same -frame name, each pairing is tested.
                            j = j + 1
                        End While
                    End If

                    'If only pane and no frame
                    If Me.BECollection(i).Name <> "Null" And Right(Me.BECollection(i).Name, 6) <> "-frame" And Right(Me.BECollection(i).Name, 5) <> "-pane" Then
                        'pane
                        sName = Me.BECollection(i).Name
                        ' Unpaired elements compete against the combined pane-and-frame values
                        ' using their own U-value.
                        If myWindowCol.MaxUValue < be.UValue Then
                            myWindowCol.MaxUValue = be.UValue
                            myWindowCol.MaxSurfName = be.Name

                        End If

                    End If

                    ' Area and weighted sums take every element of the group, whichever branch
                    ' applied above, so panes and frames each add their own area. The group ratio
                    ' therefore equals what pairing them would give. In the earlier example, the
                    ' pair adds 2.5 to TotalArea and 3.5 to TotalWeightedUValue.
                    myWindowCol.TotalArea = myWindowCol.TotalArea + be.Area
                    myWindowCol.TotalWeightedUValue = myWindowCol.TotalWeightedUValue + (be.UValue * be.Area)
                    myWindowCol.WeightedUValue = myWindowCol.TotalWeightedUValue / myWindowCol.TotalArea


                ' Pedestrian doors reuse the glazing logic, pairing -pane and -frame elements for
                ' the maximum and feeding myPedestrianCol.
                Case BuildingElementType.PedestrianDoors

                    'determine if panes or frame and find matching element
                    If Me.BECollection(i).Name <> "Null" And Right(Me.BECollection(i).Name, 6) <> "-frame" And Right(Me.BECollection(i).Name, 5) = "-pane" Then
                        'pane
                        sFrameName = Left(Me.BECollection(i).Name, Len(Me.BECollection(i).Name) - 5)

                        'find frame
                        j = 0
                        ' Frame search for door panes; as with glazing, the maximum records the
                        ' stem name, not the pane's own name.
                        While BECollection(j) IsNot Nothing
                            If Me.BECollection(j).Name = sFrameName & "-frame" Then
                                pane = be
                                frame = Me.BECollection(j)
                                dTotalArea = be.Area + frame.Area
                                dTotalAreaUv = (be.UValue * be.Area) + (frame.UValue * frame.Area)
                                dUVal = dTotalAreaUv / dTotalArea

                                sName = sFrameName
                                If myPedestrianCol.MaxUValue < dUVal Then
                                    myPedestrianCol.MaxUValue = dUVal
                                    myPedestrianCol.MaxSurfName = sName

                                End If

                            End If

                            j = j + 1
                        End While
                    End If

                    'If only pane and no frame
                    If Me.BECollection(i).Name <> "Null" And Right(Me.BECollection(i).Name, 6) <> "-frame" And Right(Me.BECollection(i).Name, 5) <> "-pane" Then
                        'pane
                        sName = Me.BECollection(i).Name
                        If myPedestrianCol.MaxUValue < be.UValue Then
                            myPedestrianCol.MaxUValue = be.UValue
                            myPedestrianCol.MaxSurfName = be.Name

                        End If

                    End If

                    ' Door totals, like glazing totals, include frames and unpaired elements
                    ' alike.
                    myPedestrianCol.TotalArea = myPedestrianCol.TotalArea + be.Area
                    myPedestrianCol.TotalWeightedUValue = myPedestrianCol.TotalWeightedUValue + (be.UValue * be.Area)
                    myPedestrianCol.WeightedUValue = myPedestrianCol.TotalWeightedUValue / myPedestrianCol.TotalArea

                ' Vehicle access doors use the same pairing and accumulation, into myVehicleCol.
                Case BuildingElementType.VehicleAccessDoors

                    'determine if panes or frame and find matching element
                    If Me.BECollection(i).Name <> "Null" And Right(Me.BECollection(i).Name, 6) <> "-frame" And Right(Me.BECollection(i).Name, 5) = "-pane" Then
                        'pane
                        sFrameName = Left(Me.BECollection(i).Name, Len(Me.BECollection(i).Name) - 5)

                        'find frame
                        j = 0
                        While BECollection(j) IsNot Nothing
                            If Me.BECollection(j).Name = sFrameName & "-frame" Then
                                pane = be
                                frame = Me.BECollection(j)
                                dTotalArea = be.Area + frame.Area
                                dTotalAreaUv = (be.UValue * be.Area) + (frame.UValue * frame.Area)
                                dUVal = dTotalAreaUv / dTotalArea

                                sName = sFrameName
                                If myVehicleCol.MaxUValue < dUVal Then
                                    myVehicleCol.MaxUValue = dUVal
                                    myVehicleCol.MaxSurfName = sName

                                End If

                            End If

                            j = j + 1
                        End While
                    End If

                    'If only pane and no frame
                    If Me.BECollection(i).Name <> "Null" And Right(Me.BECollection(i).Name, 6) <> "-frame" And Right(Me.BECollection(i).Name, 5) <> "-pane" Then
                        'pane
                        sName = Me.BECollection(i).Name
                        If myVehicleCol.MaxUValue < be.UValue Then
                            myVehicleCol.MaxUValue = be.UValue
                            myVehicleCol.MaxSurfName = be.Name

                        End If

                    End If

                    myVehicleCol.TotalArea = myVehicleCol.TotalArea + be.Area
                    myVehicleCol.TotalWeightedUValue = myVehicleCol.TotalWeightedUValue + (be.UValue * be.Area)
                    myVehicleCol.WeightedUValue = myVehicleCol.TotalWeightedUValue / myVehicleCol.TotalArea

                ' High usage entrance doors use the same pairing and accumulation, into
                ' myHighUsageCol.
                Case BuildingElementType.HighUsageEntranceDoors

                    'determine if panes or frame and find matching element
                    If Me.BECollection(i).Name <> "Null" And Right(Me.BECollection(i).Name, 6) <> "-frame" And Right(Me.BECollection(i).Name, 5) = "-pane" Then
                        'pane
                        sFrameName = Left(Me.BECollection(i).Name, Len(Me.BECollection(i).Name) - 5)

                        'find frame
                        j = 0
                        While BECollection(j) IsNot Nothing
                            If Me.BECollection(j).Name = sFrameName & "-frame" Then
                                pane = be
                                frame = Me.BECollection(j)
                                dTotalArea = be.Area + frame.Area
                                dTotalAreaUv = (be.UValue * be.Area) + (frame.UValue * frame.Area)
                                dUVal = dTotalAreaUv / dTotalArea

                                sName = sFrameName
                                If myHighUsageCol.MaxUValue < dUVal Then
                                    myHighUsageCol.MaxUValue = dUVal
                                    myHighUsageCol.MaxSurfName = sName

                                End If

                            End If

                            j = j + 1
                        End While
                    End If

                    'If only pane and no frame
                    If Me.BECollection(i).Name <> "Null" And Right(Me.BECollection(i).Name, 6) <> "-frame" And Right(Me.BECollection(i).Name, 5) <> "-pane" Then
                        'pane
                        sName = Me.BECollection(i).Name
                        If myHighUsageCol.MaxUValue < be.UValue Then
                            myHighUsageCol.MaxUValue = be.UValue
                            myHighUsageCol.MaxSurfName = be.Name

                        End If

                    End If

                    myHighUsageCol.TotalArea = myHighUsageCol.TotalArea + be.Area
                    myHighUsageCol.TotalWeightedUValue = myHighUsageCol.TotalWeightedUValue + (be.UValue * be.Area)
                    myHighUsageCol.WeightedUValue = myHighUsageCol.TotalWeightedUValue / myHighUsageCol.TotalArea

            End Select
            i = i + 1
        End While

        'do all collection
        myAllCol.TotalArea = myWallCol.TotalArea + myFloorCol.TotalArea + myRoofCol.TotalArea + myWindowCol.TotalArea + myPedestrianCol.TotalArea + myVehicleCol.TotalArea + myHighUsageCol.TotalArea
        ' The combined summary adds the seven group sums rather than revisiting elements, so it
        ' covers only the element types handled in the Select Case. Example: walls with area 40
        ' and weighted sum 18, plus roofs with area 60 and weighted sum 12, give (18 + 12) / 100 =
        ' 0.3.
        myAllCol.TotalWeightedUValue = myWallCol.TotalWeightedUValue + myFloorCol.TotalWeightedUValue + myRoofCol.TotalWeightedUValue + myWindowCol.TotalWeightedUValue + myPedestrianCol.TotalWeightedUValue + myVehicleCol.TotalWeightedUValue + myHighUsageCol.TotalWeightedUValue
        myAllCol.WeightedUValue = myAllCol.TotalWeightedUValue / myAllCol.TotalArea

    End Sub

    ''' <summary>
    ''' Working store for building elements. XmlIgnore keeps the collection object itself out of the
    ''' file, and the BuildingElements array property serializes its contents instead. This public
    ''' field and the BECollection property refer to the same object.
    ''' </summary>
    <XmlIgnore()> _
    Public xmlBECollection As New BECollection

    ''' <summary>
    ''' Assigning here replaces the store that both BuildingElements and CalcWeightedUValue read.
    ''' </summary>
    <XmlIgnore()> _
    Public Property BECollection() As BECollection
        Get
            Return xmlBECollection
        End Get
        Set(ByVal value As BECollection)
            xmlBECollection = value
        End Set
    End Property

    ''' <summary>
    ''' Zone-group store, serialized through ZoneGroups rather than directly.
    ''' </summary>
    <XmlIgnore()> _
    Public xmlZGCollection As New ZGCollection

    <XmlIgnore()> _
    Public Property ZGCollection() As ZGCollection
        Get
            Return xmlZGCollection
        End Get
        Set(ByVal value As ZGCollection)
            xmlZGCollection = value
        End Set
    End Property

    ''' <summary>
    ''' Zone store, serialized through Zones rather than directly.
    ''' </summary>
    <XmlIgnore()> _
    Public xmlZoneCollection As New ZoneCollection

    <XmlIgnore()> _
    Public Property ZoneCollection() As ZoneCollection
        Get
            Return xmlZoneCollection
        End Get
        Set(ByVal value As ZoneCollection)
            xmlZoneCollection = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the results of CalcWeightedUValue. It is not saved, so after readXML it stays empty
    ''' until that method runs again.
    ''' </summary>
    <XmlIgnore()> _
    Public xmlWeightedUValueCol As New WeightedUValueCollection

    <XmlIgnore()> _
    Public Property WeightedUValueCollection() As WeightedUValueCollection
        Get
            Return xmlWeightedUValueCol
        End Get
        Set(ByVal value As WeightedUValueCollection)
            xmlWeightedUValueCol = value
        End Set
    End Property

    <XmlIgnore()> _
    Private errorNumberField As Integer

    ''' <summary>
    ''' 0 after a successful readXML and -1 after a failed one; never part of the file.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ErrorNumber() As Integer
        Get
            Return errorNumberField
        End Get
        Set(ByVal value As Integer)
            errorNumberField = value
        End Set
    End Property

    <XmlIgnore()> _
    Private errorMessageField As String

    ''' <summary>
    ''' Exception text from a failed readXML; never part of the file.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ErrorMessage() As String
        Get
            Return errorMessageField
        End Get
        Set(ByVal value As String)
            errorMessageField = value
        End Set
    End Property

    <XmlIgnore()> _
    Private errorObjectsField As ErrorObject

    ''' <summary>
    ''' In-memory list of ErrorObject items. XmlIgnore on both this field and ErrorObjects keeps
    ''' errors out of the saved file.
    ''' </summary>
    <XmlIgnore()> _
    Public xmlErrorCollection As New ErrorCollection

    <XmlIgnore()> _
    Public Property ErrorCollection() As ErrorCollection
        Get
            Return xmlErrorCollection
        End Get
        Set(ByVal value As ErrorCollection)
            xmlErrorCollection = value
        End Set
    End Property

    ''' <summary>
    ''' Array view over xmlErrorCollection; assigning clears the list and then adds the given items.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ErrorObjects() As ErrorObject()
        Get
            Return xmlErrorCollection.ToArray
        End Get
        Set(ByVal value As ErrorObject())
            xmlErrorCollection.Clear()
            xmlErrorCollection.AddRange(value)
        End Set
    End Property

    'these are needed in all NCMModels hence dont break common code to have two identical NCM models
    Function isOfficeStorageSpace(ByVal ID As Integer) As Boolean
        ' Forwards to the module for the building's NCMVersion. Versions 3.2 to 3.4 share
        ' modNCM3_2, and Undefined, the constructor default, gives False.
        Select Case NCMVersion
            Case BuildingNCMVersion.vNCM3_2, BuildingNCMVersion.vNCM3_3, BuildingNCMVersion.vNCM3_4
                Return modNCM3_2.isOfficeStorageSpace(ID)
            Case BuildingNCMVersion.vNCM3_5
                Return modNCM3_5.isOfficeStorageSpace(ID)
            Case BuildingNCMVersion.vNCM4_1
                Return modNCM4_1.isOfficeStorageSpace(ID)
            Case BuildingNCMVersion.vNCM4_1_4
                Return modNCM4_1_4.isOfficeStorageSpace(ID)
            Case Else
                Return False
        End Select
    End Function

    'these are needed in all NCMModels hence dont break common code to have two identical NCM models
    Function isCorridororCirculation(ByVal ID As Integer) As Boolean
        ' Same routing as isOfficeStorageSpace: 3.2 to 3.4 go to modNCM3_2, and unmatched versions
        ' give False.
        Select Case NCMVersion
            Case BuildingNCMVersion.vNCM3_2, BuildingNCMVersion.vNCM3_3, BuildingNCMVersion.vNCM3_4
                Return modNCM3_2.isCorridororCirculation(ID)
            Case BuildingNCMVersion.vNCM3_5
                Return modNCM3_5.isCorridororCirculation(ID)
            Case BuildingNCMVersion.vNCM4_1
                Return modNCM4_1.isCorridororCirculation(ID)
            Case BuildingNCMVersion.vNCM4_1_4
                Return modNCM4_1_4.isCorridororCirculation(ID)
            Case Else
                Return False
        End Select
    End Function

    'these are needed in all NCMModels hence dont break common code to have two identical NCM models
    Function GetPeopleDensity(ByVal ID As Integer) As Single
        ' Returns 0 when NCMVersion matches no case, so an unset version yields a zero result
        ' rather than an error.
        Select Case NCMVersion
            Case BuildingNCMVersion.vNCM3_2, BuildingNCMVersion.vNCM3_3, BuildingNCMVersion.vNCM3_4
                Return modNCM3_2.GetPeopleDensity(ID)
            Case BuildingNCMVersion.vNCM3_5
                Return modNCM3_5.GetPeopleDensity(ID)
            Case BuildingNCMVersion.vNCM4_1
                Return modNCM4_1.GetPeopleDensity(ID)
            Case BuildingNCMVersion.vNCM4_1_4
                Return modNCM4_1_4.GetPeopleDensity(ID)
            Case Else
                Return 0
        End Select
    End Function

    'these are needed in all NCMModels hence dont break common code to have two identical NCM models
    Function GetDisplayLighting(ByVal ID As Integer) As Single
        ' Same version routing as GetPeopleDensity; unmatched versions give 0.
        Select Case NCMVersion
            Case BuildingNCMVersion.vNCM3_2, BuildingNCMVersion.vNCM3_3, BuildingNCMVersion.vNCM3_4
                Return modNCM3_2.GetDisplayLighting(ID)
            Case BuildingNCMVersion.vNCM3_5
                Return modNCM3_5.GetDisplayLighting(ID)
            Case BuildingNCMVersion.vNCM4_1
                Return modNCM4_1.GetDisplayLighting(ID)
            Case BuildingNCMVersion.vNCM4_1_4
                Return modNCM4_1_4.GetDisplayLighting(ID)
            Case Else
                Return 0
        End Select
    End Function

    'these are needed in all NCMModels hence dont break common code to have two identical NCM models
    Function GetNotinNCM(ByVal ID As Integer) As Boolean
        ' Unlike the functions above, 3.3 and 3.4 route to modNCM3_3 here, while 3.2 stays with
        ' modNCM3_2.
        Select Case NCMVersion
            Case BuildingNCMVersion.vNCM3_2
                Return modNCM3_2.GetNotinNCM(ID)
            Case BuildingNCMVersion.vNCM3_3, BuildingNCMVersion.vNCM3_4
                Return modNCM3_3.GetNotinNCM(ID)
            Case BuildingNCMVersion.vNCM3_5
                Return modNCM3_5.GetNotinNCM(ID)
            Case BuildingNCMVersion.vNCM4_1
                Return modNCM4_1.GetNotinNCM(ID)
            Case BuildingNCMVersion.vNCM4_1_4
                Return modNCM4_1_4.GetNotinNCM(ID)
            Case Else
                Return False
        End Select
    End Function

    'these are needed in all NCMModels hence dont break common code to have two identical NCM models
    Function GetHEPADef(ByVal ID As Integer) As Boolean
        ' Routes to each module's isHEPADef, with the same 3.2 versus 3.3/3.4 split as
        ' GetNotinNCM.
        Select Case NCMVersion
            Case BuildingNCMVersion.vNCM3_2
                Return modNCM3_2.isHEPADef(ID)
            Case BuildingNCMVersion.vNCM3_3, BuildingNCMVersion.vNCM3_4
                Return modNCM3_3.isHEPADef(ID)
            Case BuildingNCMVersion.vNCM3_5
                Return modNCM3_5.isHEPADef(ID)
            Case BuildingNCMVersion.vNCM4_1
                Return modNCM4_1.isHEPADef(ID)
            Case BuildingNCMVersion.vNCM4_1_4
                Return modNCM4_1_4.isHEPADef(ID)
            Case Else
                Return False
        End Select
    End Function

    Private nameField As String

    Private tBDPathField As String

    Private tBDFileNameField As String

    Private gUIDField As String

    Private bDesignField As Boolean

    Private bNotionalField As Boolean

    Private bTypicalField As Boolean

    Private bReferenceField As Boolean

    Private tCDPathField As String

    Private t3DPathField As String

    Private tBDNoShadesPathField As String

    ''' <summary>
    ''' Stored and serialized as a String despite its b prefix, so the file holds whatever text was
    ''' assigned.
    ''' </summary>
    Private bReExportField As String

    Private bHasExternalZonesField As Boolean

    Private shadowStepSizeField As Integer

    Private typeField As BuildingType

    Private designAirPermeabilityField As Single

    Private infGuideATypeField As Integer

    Private infGuideASizeField As Integer

    Private desAlphaField As Single

    Private desTotExtAreaField As Single

    Private desAvgUValueField As Single

    Private desTotBuildConductField As Single

    Private notAlphaField As Single

    Private notTotExtAreaField As Single

    Private notAvgUValueField As Single

    Private notTotBuildConductField As Single

    Private typAlphaField As Single

    Private typTotExtAreaField As Single

    Private typAvgUValueField As Single

    Private typTotBuildConductField As Single

    Private refAlphaField As Single

    Private refTotExtAreaField As Single

    Private refAvgUValueField As Single

    Private refTotBuildConductField As Single

    Private regTypeField As BuildingRegType

    Private s6BTypeField As BuildingS6BType

    Private s6AccredConstField As Boolean

    Private nCMVersionField As BuildingNCMVersion

    Private buildingElementsField() As BuildingElement

    Private zoneGroupsField() As ZoneGroup

    Private zonesField() As Zone

    Private totalVolumeField As Single

    ''' <summary>
    ''' XmlSerializer calls this parameterless constructor before applying values from the file, so
    ''' any element missing from the XML keeps the default set here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' The four b flags start True, so a new or partially specified building has all of them
        ' enabled.
        Me.bDesignField = True
        Me.bNotionalField = True
        Me.bTypicalField = True
        Me.bReferenceField = True
        Me.bHasExternalZonesField = False
        Me.shadowStepSizeField = 30
        Me.designAirPermeabilityField = 10.0F
        Me.infGuideATypeField = 1
        Me.infGuideASizeField = 11
        Me.desAlphaField = 0.0F
        Me.desTotExtAreaField = 0.0F
        Me.desAvgUValueField = 0.0F
        Me.desTotBuildConductField = 0.0F
        Me.notAlphaField = 0.0F
        Me.notTotExtAreaField = 0.0F
        Me.notAvgUValueField = 0.0F
        Me.notTotBuildConductField = 0.0F
        Me.typAlphaField = 0.0F
        Me.typTotExtAreaField = 0.0F
        Me.typAvgUValueField = 0.0F
        Me.typTotBuildConductField = 0.0F
        Me.refAlphaField = 0.0F
        Me.refTotExtAreaField = 0.0F
        Me.refAvgUValueField = 0.0F
        Me.refTotBuildConductField = 0.0F
        Me.s6AccredConstField = False
        ' Undefined makes every NCM lookup above fall to its Case Else result until a version is
        ' assigned.
        Me.nCMVersionField = BuildingNCMVersion.Undefined
        Me.totalVolumeField = 0.0F
    End Sub

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property TBDPath() As String
        Get
            Return Me.tBDPathField
        End Get
        Set(ByVal value As String)
            Me.tBDPathField = value
        End Set
    End Property

    Public Property TBDFileName() As String
        Get
            Return Me.tBDFileNameField
        End Get
        Set(ByVal value As String)
            Me.tBDFileNameField = value
        End Set
    End Property

    Public Property GUID() As String
        Get
            Return Me.gUIDField
        End Get
        Set(ByVal value As String)
            Me.gUIDField = value
        End Set
    End Property

    Public Property bDesign() As Boolean
        Get
            Return Me.bDesignField
        End Get
        Set(ByVal value As Boolean)
            Me.bDesignField = value
        End Set
    End Property

    Public Property bNotional() As Boolean
        Get
            Return Me.bNotionalField
        End Get
        Set(ByVal value As Boolean)
            Me.bNotionalField = value
        End Set
    End Property

    Public Property bTypical() As Boolean
        Get
            Return Me.bTypicalField
        End Get
        Set(ByVal value As Boolean)
            Me.bTypicalField = value
        End Set
    End Property

    Public Property bReference() As Boolean
        Get
            Return Me.bReferenceField
        End Get
        Set(ByVal value As Boolean)
            Me.bReferenceField = value
        End Set
    End Property

    Public Property TCDPath() As String
        Get
            Return Me.tCDPathField
        End Get
        Set(ByVal value As String)
            Me.tCDPathField = value
        End Set
    End Property

    Public Property T3DPath() As String
        Get
            Return Me.t3DPathField
        End Get
        Set(ByVal value As String)
            Me.t3DPathField = value
        End Set
    End Property

    Public Property TBDNoShadesPath() As String
        Get
            Return Me.tBDNoShadesPathField
        End Get
        Set(ByVal value As String)
            Me.tBDNoShadesPathField = value
        End Set
    End Property

    Public Property bReExport() As String
        Get
            Return Me.bReExportField
        End Get
        Set(ByVal value As String)
            Me.bReExportField = value
        End Set
    End Property

    Public Property bHasExternalZones() As Boolean
        Get
            Return Me.bHasExternalZonesField
        End Get
        Set(ByVal value As Boolean)
            Me.bHasExternalZonesField = value
        End Set
    End Property

    Public Property ShadowStepSize() As Integer
        Get
            Return Me.shadowStepSizeField
        End Get
        Set(ByVal value As Integer)
            Me.shadowStepSizeField = value
        End Set
    End Property

    Public Property Type() As BuildingType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As BuildingType)
            Me.typeField = value
        End Set
    End Property

    Public Property DesignAirPermeability() As Single
        Get
            Return Me.designAirPermeabilityField
        End Get
        Set(ByVal value As Single)
            Me.designAirPermeabilityField = value
        End Set
    End Property

    Public Property InfGuideAType() As Integer
        Get
            Return Me.infGuideATypeField
        End Get
        Set(ByVal value As Integer)
            Me.infGuideATypeField = value
        End Set
    End Property

    Public Property InfGuideASize() As Integer
        Get
            Return Me.infGuideASizeField
        End Get
        Set(ByVal value As Integer)
            Me.infGuideASizeField = value
        End Set
    End Property

    Public Property DesAlpha() As Single
        Get
            Return Me.desAlphaField
        End Get
        Set(ByVal value As Single)
            Me.desAlphaField = value
        End Set
    End Property

    Public Property DesTotExtArea() As Single
        Get
            Return Me.desTotExtAreaField
        End Get
        Set(ByVal value As Single)
            Me.desTotExtAreaField = value
        End Set
    End Property

    Public Property DesAvgUValue() As Single
        Get
            Return Me.desAvgUValueField
        End Get
        Set(ByVal value As Single)
            Me.desAvgUValueField = value
        End Set
    End Property

    Public Property DesTotBuildConduct() As Single
        Get
            Return Me.desTotBuildConductField
        End Get
        Set(ByVal value As Single)
            Me.desTotBuildConductField = value
        End Set
    End Property

    Public Property NotAlpha() As Single
        Get
            Return Me.notAlphaField
        End Get
        Set(ByVal value As Single)
            Me.notAlphaField = value
        End Set
    End Property

    Public Property NotTotExtArea() As Single
        Get
            Return Me.notTotExtAreaField
        End Get
        Set(ByVal value As Single)
            Me.notTotExtAreaField = value
        End Set
    End Property

    Public Property NotAvgUValue() As Single
        Get
            Return Me.notAvgUValueField
        End Get
        Set(ByVal value As Single)
            Me.notAvgUValueField = value
        End Set
    End Property

    Public Property NotTotBuildConduct() As Single
        Get
            Return Me.notTotBuildConductField
        End Get
        Set(ByVal value As Single)
            Me.notTotBuildConductField = value
        End Set
    End Property

    Public Property TypAlpha() As Single
        Get
            Return Me.typAlphaField
        End Get
        Set(ByVal value As Single)
            Me.typAlphaField = value
        End Set
    End Property

    Public Property TypTotExtArea() As Single
        Get
            Return Me.typTotExtAreaField
        End Get
        Set(ByVal value As Single)
            Me.typTotExtAreaField = value
        End Set
    End Property

    Public Property TypAvgUValue() As Single
        Get
            Return Me.typAvgUValueField
        End Get
        Set(ByVal value As Single)
            Me.typAvgUValueField = value
        End Set
    End Property

    Public Property TypTotBuildConduct() As Single
        Get
            Return Me.typTotBuildConductField
        End Get
        Set(ByVal value As Single)
            Me.typTotBuildConductField = value
        End Set
    End Property

    Public Property RefAlpha() As Single
        Get
            Return Me.refAlphaField
        End Get
        Set(ByVal value As Single)
            Me.refAlphaField = value
        End Set
    End Property

    Public Property RefTotExtArea() As Single
        Get
            Return Me.refTotExtAreaField
        End Get
        Set(ByVal value As Single)
            Me.refTotExtAreaField = value
        End Set
    End Property

    Public Property RefAvgUValue() As Single
        Get
            Return Me.refAvgUValueField
        End Get
        Set(ByVal value As Single)
            Me.refAvgUValueField = value
        End Set
    End Property

    Public Property RefTotBuildConduct() As Single
        Get
            Return Me.refTotBuildConductField
        End Get
        Set(ByVal value As Single)
            Me.refTotBuildConductField = value
        End Set
    End Property

    Public Property RegType() As BuildingRegType
        Get
            Return Me.regTypeField
        End Get
        Set(ByVal value As BuildingRegType)
            Me.regTypeField = value
        End Set
    End Property

    Public Property S6BType() As BuildingS6BType
        Get
            Return Me.s6BTypeField
        End Get
        Set(ByVal value As BuildingS6BType)
            Me.s6BTypeField = value
        End Set
    End Property

    Public Property S6AccredConst() As Boolean
        Get
            Return Me.s6AccredConstField
        End Get
        Set(ByVal value As Boolean)
            Me.s6AccredConstField = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses which modNCM module the lookup functions consult, so changing it can change their
    ''' answers for the same ID.
    ''' </summary>
    Public Property NCMVersion() As BuildingNCMVersion
        Get
            Return Me.nCMVersionField
        End Get
        Set(ByVal value As BuildingNCMVersion)
            Me.nCMVersionField = value
        End Set
    End Property

    ''' <summary>
    ''' The only route by which building elements enter and leave the XML. The getter returns the
    ''' collection's contents as an array. The setter, called by the serializer on load, clears the
    ''' collection and refills it, and assigning Nothing leaves it empty.
    ''' </summary>
    <XmlElement("BuildingElements")> _
    Public Property BuildingElements() As BuildingElement()
        Get
            Return xmlBECollection.ToArray
        End Get
        Set(ByVal value As BuildingElement())
            xmlBECollection.Clear()
            If value IsNot Nothing Then xmlBECollection.AddRange(value)
        End Set
    End Property

    ''' <summary>
    ''' Same array-to-collection bridge for zone groups, with the same Nothing handling.
    ''' </summary>
    <XmlElement("ZoneGroups")> _
    Public Property ZoneGroups() As ZoneGroup()
        Get
            Return xmlZGCollection.ToArray
        End Get
        Set(ByVal value As ZoneGroup())
            xmlZGCollection.Clear()
            If value IsNot Nothing Then xmlZGCollection.AddRange(value)
        End Set
    End Property

    ''' <summary>
    ''' Same bridge for zones; assigning Nothing leaves the collection empty.
    ''' </summary>
    <XmlElement("Zones")> _
    Public Property Zones() As Zone()
        Get
            Return xmlZoneCollection.ToArray
        End Get
        Set(ByVal value As Zone())
            xmlZoneCollection.Clear()
            If value IsNot Nothing Then xmlZoneCollection.AddRange(value)
        End Set
    End Property

    ''' <summary>
    ''' Stored value only; nothing in this class computes it from the zones.
    ''' </summary>
    Public Property TotalVolume() As Single
        Get
            Return Me.totalVolumeField
        End Get
        Set(ByVal value As Single)
            Me.totalVolumeField = value
        End Set
    End Property

End Class
