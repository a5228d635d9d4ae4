''' <summary>
''' Shared helpers for the rest of the tool: loose numeric and geometric tests on Single arrays
''' indexed x, y, z as 0, 1, 2; rounding; path splitting; lookups in the global collections; and the
''' error and shutdown path. ErrorAndExit does not stop anything itself. It reports the message and
''' sets the global ErrorState, and callers such as PrepareNewProject and RunMainSub check that flag
''' after each step. Lookups that fail call it and still return a value. ShutDown releases the
''' globals declared in modMain, closes the TBD document, deletes the temporary copies recorded by
''' ReExportReImport, and closes the main form.
''' </summary>
Module modMisc

    ' Utility functions, constants, etc

    ' Debug message levels:
    '       Vital           1           Common error messages
    '       Important       2           Less common error messages, key import info
    '       Info            3           Any other extra info


    Public Function IsWithin(tol As Single, a As Single, b As Single) As Boolean
        ' True only when the difference is strictly less than tol. With tol 0.1, a 3.0 and b 3.05,
        ' the tests are 3.1 > 3.05 and 3.15 > 3.0, so the result is true. Two values exactly tol
        ' apart give false.
        If a + tol > b AndAlso b + tol > a Then IsWithin = True Else IsWithin = False
    End Function
    ''' <summary>
    ''' Uses the straight-line distance, and a distance exactly equal to tol counts as within. This
    ''' is unlike IsWithin, which is strict. Both arrays need at least three elements.
    ''' </summary>
    Public Function PointIsWithin3D(tol As Single, point1() As Single, point2() As Single) As Boolean
        ' Checks whether two points in 3D space are within a certain distance of one another
        If Hypot(point1(0) - point2(0), point1(1) - point2(1), point1(2) - point2(2)) > tol _
            Then PointIsWithin3D = False Else PointIsWithin3D = True
    End Function
    ''' <summary>
    ''' The ^ operator works in Double, and the result is narrowed to Single on return; for example,
    ''' 3 and 4 give 5.
    ''' </summary>
    Public Function Hypot(s1 As Single, s2 As Single) As Single
        Hypot = (s1 * s1 + s2 * s2) ^ 0.5
    End Function
    ''' <summary>
    ''' The 3D overload is used by PointIsWithin3D, LineLength and PointSeparation; for example, 1,
    ''' 2, 2 gives 3.
    ''' </summary>
    Public Function Hypot(s1 As Single, s2 As Single, s3 As Single) As Single
        Hypot = (s1 * s1 + s2 * s2 + s3 * s3) ^ 0.5
    End Function
    ''' <summary>
    ''' Reads rows startIndex to startIndex+2 of myVH.Coord as the three matrix columns, so rows
    ''' startIndex+1 and startIndex+2 must exist. The result equals the scalar triple product
    ''' v1·(v2×v3), whose sign gives the orientation of the three vertices about the origin.
    ''' </summary>
    Public Function Determ3(myVH As clsSGVertexHolder, startIndex As Long) As Single
        ' Given the 1D index in the VertexHolder of a boundary edge, returns the value of
        ' 3x3 matrix det=|v1x v2x v3x|
        '                |v1y v2y v3y|
        '                |v1z v2z v3z|
        ' The format is the following, for each edge (column) read down, for each column of data in myVH
        '   -- Input: edge index in a vertex holder and myVH.Data
        ' v1x v1y v1z v2x v2y v2z ... vNx vNy vNz
        Dim info1 As Single = myVH.Coord(startIndex, 0)
        Dim info2 As Single = myVH.Coord(startIndex + 1, 0)
        Dim info3 As Single = myVH.Coord(startIndex + 2, 0)
        Dim info4 As Single = myVH.Coord(startIndex, 1)
        Dim info5 As Single = myVH.Coord(startIndex + 1, 1)
        Dim info6 As Single = myVH.Coord(startIndex + 2, 1)
        Dim info7 As Single = myVH.Coord(startIndex, 2)
        Dim info8 As Single = myVH.Coord(startIndex + 1, 2)
        Dim info9 As Single = myVH.Coord(startIndex + 2, 2)
        ' This is the rule of Sarrus expansion. For vertices (1,0,0), (0,1,0) and (0,0,1), only
        ' info1*info5*info9 is non-zero, so the result is 1; swapping two vertices gives -1.
        Determ3 = info1 * info5 * info9 + info3 * info4 * info8 + info2 * info6 * info7 - _
          (info3 * info5 * info7 + info1 * info6 * info8 + info2 * info4 * info9)
    End Function
    ''' <summary>
    ''' Multiplies by pi/180, so 180 gives about 3.14159. The result is held as a Single, so the
    ''' long constant is rounded.
    ''' </summary>
    Public Function RadFromDeg(ByVal deg As Single) As Single
        RadFromDeg = deg * 0.01745329251994329576923690768489
    End Function
    ''' <summary>
    ''' Gives the smaller gap between two bearings, from 0 to 180, when the inputs are less than 360
    ''' apart. For 350 and 10, the steps are 340, then 340 - 360 = -20, then 20. Inputs further
    ''' apart are not wrapped: 10 and 730 give 360.
    ''' </summary>
    Public Function AngleDifference(ByVal ang1 As Single, ByVal ang2 As Single) As Single
        AngleDifference = ang1 - ang2
        If AngleDifference < 0 Then AngleDifference = -AngleDifference
        If AngleDifference > 180 Then AngleDifference -= 360
        If AngleDifference < 0 Then AngleDifference = -AngleDifference
    End Function
    ''' <summary>
    ''' Row 0 and row 1 of myLine are the two endpoints, and columns 0 to 2 hold x, y and z.
    ''' </summary>
    Public Function LineLength(myLine(,) As Single) As Single
        Return Hypot(myLine(1, 0) - myLine(0, 0), myLine(1, 1) - myLine(0, 1), myLine(1, 2) - myLine(0, 2))
    End Function
    ''' <summary>
    ''' Treats a line as horizontal when its endpoint z values differ by less than 0.1, in the
    ''' model's length units.
    ''' </summary>
    Public Function LineIsHorizontal(myLine(,) As Single) As Boolean
        Return IsWithin(0.1, myLine(0, 2), myLine(1, 2)) ' Checks z values are the same
    End Function
    ''' <summary>
    ''' Midpoints round away from zero, so 1.125 gives 1.13, not the 1.12 that round-to-even would
    ''' give. The Single is widened to Double before rounding, and the result is converted to
    ''' Decimal.
    ''' </summary>
    Public Function Rnd2(value As Single) As Decimal
        Return Math.Round(value, 2, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' Same rule at three places: 0.0625 gives 0.063, not 0.062.
    ''' </summary>
    Public Function Rnd3(value As Single) As Decimal
        'Round & convert
        Return Math.Round(value, 3, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' This and the next two debug routines have empty bodies, so their messages are discarded
    ''' whatever the level.
    ''' </summary>
    Public Sub DBGMSG(ByVal myString As String)
        ' Minor debug -- but don't log these comments, too many!
    End Sub
    Public Sub DBGIMPORTANT(ByVal myString As String)
        ' Debug with improtant info
    End Sub
    Public Sub DBGVITAL(ByVal myString As String)
        ' Debug with vital info
    End Sub
    ''' <summary>
    ''' Entries are separated by a blank line. A non-empty outputlog at the end of RunMainSub is
    ''' what causes the _log.txt file and the "issues were encountered" message.
    ''' </summary>
    Public Sub AddCommentToLogFile(comment As String)
        If outputlog = "" Then outputlog = comment Else outputlog &= vbCrLf & vbCrLf & comment
    End Sub
    Public Sub AddDebugCommentToLogFile(comment As String)
        ' Don't add debug comments
    End Sub
    ''' <summary>
    ''' Keeps everything after the last directory separator up to the final dot: "C:\a\b.c.tbd" gives "b.c". A
    ''' name with no dot is returned whole.
    ''' </summary>
    Public Function FileNameFromPath(myPath As String) As String
        ' Splits only on the platform's directory separator, so on Windows a path that uses only
        ' "/" stays in one piece.
        Dim mySplit() As String = Split(myPath, IO.Path.DirectorySeparatorChar)
        Dim ub As Long = UBound(mySplit)
        Dim myFilename As String = ""
        ' The last segment is the file name. Every dot-separated part except the last is rejoined,
        ' so a name such as ".cfg" gives an empty string.
        Dim mySplit2() As String = Split(mySplit(ub), ".")
        myFilename = mySplit2(0)
        For i As Int16 = 1 To UBound(mySplit2) - 1
            myFilename &= "." & mySplit2(i)
        Next
        FileNameFromPath = myFilename
    End Function
    ''' <summary>
    ''' Splits on a literal backslash and drops the last segment, with no trailing separator:
    ''' "C:\a\b.tbd" gives "C:\a". A string with no backslash is returned whole, because the loop
    ''' runs from 1 to -1 and does nothing.
    ''' </summary>
    Public Function DirectoryFromPath(myPath As String) As String
        Dim mySplit() As String = Split(myPath, "\")
        Dim myDirectory As String = ""
        myDirectory = mySplit(0)
        For i As Int16 = 1 To UBound(mySplit) - 1
            myDirectory &= "\" & mySplit(i)
        Next
        DirectoryFromPath = myDirectory
    End Function
    ''' <summary>
    ''' Despite the name, nothing exits here. The message goes to the console when HideUI is set,
    ''' otherwise to a modal box, and the caller must test ErrorState to stop.
    ''' </summary>
    Public Sub ErrorAndExit(errmsg As String)
        Dim myOutputString As String = "An error has occurred and the tool will now exit."
        If errmsg = "" Then
            myOutputString &= vbCrLf & "No details avaiable."
        Else
            myOutputString &= vbCrLf & "Details:" & vbCrLf & errmsg
        End If
        myOutputString &= vbCrLf & vbCrLf & "NB: Please include ""_sapgeomtool.txt"" file in any emails to Northwind support."
        If HideUI Then
            Console.WriteLine(myOutputString)
        Else
            MsgBox(myOutputString, vbOKOnly + vbCritical, "SAP Geometry Tool")
        End If

        ' The flag is set only after the message has been shown, so with the form shown the box is
        ' dismissed before the flag becomes visible.
        ErrorState = True
    End Sub
    ''' <summary>
    ''' The TBD document is closed before DeleteTBDPath is deleted, so the temporary copy is no
    ''' longer held by the document when it is removed. The form is closed last, after the data it
    ''' displayed has been released.
    ''' </summary>
    Public Sub ShutDown()
        ' Free up memory and delete temporary files that have been generated
        If mySGData IsNot Nothing Then mySGData = Nothing
        If myTBDDoc IsNot Nothing Then
            ' The document is closed when it was opened from a temporary copy made by
            ' ReExportReImport, even with the form shown, or when running hidden.
            If DeleteTBDPath <> "" OrElse HideUI Then
                myTBDDoc.close()
            End If
            myTBDDoc = Nothing
        End If
        If mySurveyData IsNot Nothing Then
            mySurveyData.Clear()
            mySurveyData = Nothing
        End If
        If myZoneData IsNot Nothing Then
            myZoneData.Clear()
            myZoneData = Nothing
        End If
        If myElementKeyRing IsNot Nothing Then
            myElementKeyRing.Clear()
            myElementKeyRing = Nothing
        End If
        If myDwellingData IsNot Nothing Then
            myDwellingData.Clear()
            myDwellingData = Nothing
        End If
        If globalOptions IsNot Nothing Then
            globalOptions = Nothing
        End If
        If myZGData IsNot Nothing Then
            myZGData.Clear()
            myZGData = Nothing
        End If
        If myStoreyData IsNot Nothing Then
            myStoreyData.Clear()
            myStoreyData = Nothing
        End If
        If myGlazElements IsNot Nothing Then
            myGlazElements.Clear()
            myGlazElements = Nothing
        End If
        outputlog = ""

        ' File.Delete does not fail when the file is already missing, but it does throw if the
        ' path's directory no longer exists.
        If DeleteTas3DPath <> "" Then
            System.IO.File.Delete(DeleteTas3DPath)
        End If
        If DeleteTBDPath <> "" Then
            System.IO.File.Delete(DeleteTBDPath)
        End If

        If myMainForm IsNot Nothing Then
            myMainForm.Close()
            myMainForm = Nothing
        End If

        GC.Collect()

    End Sub
    ''' <summary>
    ''' Maps an element type, together with what its surface adjoins, to a heat-loss category; for
    ''' example, Floor with Ground gives GroundFloor. Any pair not listed, such as Roof with Party,
    ''' calls ErrorAndExit and returns NotSpecified, so callers always get a value but find
    ''' ErrorState set.
    ''' </summary>
    Public Function IdentifyHLType(basictype As modSAPEnums.sapBEType, linktype As modSAPEnums.sapSurfType) As modSAPEnums.sapHeatLossType
        Select Case basictype

            Case modSAPEnums.sapBEType.Floor
                Select Case linktype
                    Case modSAPEnums.sapSurfType.Ground
                        IdentifyHLType = modSAPEnums.sapHeatLossType.GroundFloor
                    Case modSAPEnums.sapSurfType.InternalToDwelling
                        IdentifyHLType = modSAPEnums.sapHeatLossType.InternalFloor
                    Case modSAPEnums.sapSurfType.Party
                        IdentifyHLType = modSAPEnums.sapHeatLossType.PartyFloor
                    Case modSAPEnums.sapSurfType.External
                        IdentifyHLType = modSAPEnums.sapHeatLossType.ExposedFloor
                    Case modSAPEnums.sapSurfType.ColdLink
                        IdentifyHLType = modSAPEnums.sapHeatLossType.ColdLinkFloor
                    Case Else
                        Call ErrorAndExit("Failed to determine surface heat loss type.") : IdentifyHLType = modSAPEnums.sapHeatLossType.NotSpecified
                End Select

            Case modSAPEnums.sapBEType.Wall
                Select Case linktype
                    Case modSAPEnums.sapSurfType.External
                        IdentifyHLType = modSAPEnums.sapHeatLossType.ExternalWall
                    Case modSAPEnums.sapSurfType.Party
                        IdentifyHLType = modSAPEnums.sapHeatLossType.PartyWall
                    Case modSAPEnums.sapSurfType.InternalToDwelling
                        IdentifyHLType = modSAPEnums.sapHeatLossType.InternalWall
                    Case modSAPEnums.sapSurfType.Ground
                        ' A wall against the ground is classed as a basement wall.
                        IdentifyHLType = modSAPEnums.sapHeatLossType.BasementWall
                    Case modSAPEnums.sapSurfType.ColdLink
                        IdentifyHLType = modSAPEnums.sapHeatLossType.ColdLinkWall
                    Case Else
                        Call ErrorAndExit("Failed to determine surface heat loss type.") : IdentifyHLType = modSAPEnums.sapHeatLossType.NotSpecified
                End Select

            Case modSAPEnums.sapBEType.WallRoofRoom
                Select Case linktype
                    Case modSAPEnums.sapSurfType.ColdLink
                        IdentifyHLType = modSAPEnums.sapHeatLossType.ColdLinkWall
                    Case modSAPEnums.sapSurfType.External
                        IdentifyHLType = modSAPEnums.sapHeatLossType.ExternalWall
                    Case modSAPEnums.sapSurfType.Party
                        IdentifyHLType = modSAPEnums.sapHeatLossType.PartyWall
                    Case modSAPEnums.sapSurfType.InternalToDwelling
                        IdentifyHLType = modSAPEnums.sapHeatLossType.InternalWall
                    Case Else
                        Call ErrorAndExit("Failed to determine surface heat loss type.") : IdentifyHLType = modSAPEnums.sapHeatLossType.NotSpecified
                End Select

            ' A ceiling with an InternalToDwelling link is not listed here, so it falls to the
            ' error case.
            Case modSAPEnums.sapBEType.CeilingRoofRoom
                Select Case linktype
                    Case modSAPEnums.sapSurfType.ColdLink
                        IdentifyHLType = modSAPEnums.sapHeatLossType.ColdLinkFloor
                    Case modSAPEnums.sapSurfType.External
                        IdentifyHLType = modSAPEnums.sapHeatLossType.Roof
                    Case modSAPEnums.sapSurfType.Party
                        IdentifyHLType = modSAPEnums.sapHeatLossType.PartyFloor
                    Case Else
                        Call ErrorAndExit("Failed to determine surface heat loss type.") : IdentifyHLType = modSAPEnums.sapHeatLossType.NotSpecified
                End Select

            Case modSAPEnums.sapBEType.Roof
                Select Case linktype
                    Case modSAPEnums.sapSurfType.External
                        IdentifyHLType = modSAPEnums.sapHeatLossType.Roof
                    Case Else
                        Call ErrorAndExit("Failed to determine surface heat loss type.") : IdentifyHLType = modSAPEnums.sapHeatLossType.NotSpecified
                End Select

            ' A window on an internal surface is counted as internal wall rather than glazing.
            Case modSAPEnums.sapBEType.Window, modSAPEnums.sapBEType.WindowNoSill
                Select Case linktype
                    Case modSAPEnums.sapSurfType.InternalToDwelling
                        IdentifyHLType = modSAPEnums.sapHeatLossType.InternalWall
                    Case modSAPEnums.sapSurfType.External
                        IdentifyHLType = modSAPEnums.sapHeatLossType.Window
                    Case Else
                        Call ErrorAndExit("Failed to determine surface heat loss type.") : IdentifyHLType = modSAPEnums.sapHeatLossType.NotSpecified
                End Select

            ' Doors and roof windows ignore linktype entirely.
            Case modSAPEnums.sapBEType.SolidDoor
                IdentifyHLType = modSAPEnums.sapHeatLossType.SolidDoor

            Case modSAPEnums.sapBEType.SemiGlazedDoor
                IdentifyHLType = modSAPEnums.sapHeatLossType.SemiGlazedDoor

            Case modSAPEnums.sapBEType.RoofWindow
                IdentifyHLType = modSAPEnums.sapHeatLossType.RoofWindow

            Case Else
                Call ErrorAndExit("Failed to determine surface heat loss type.") : IdentifyHLType = modSAPEnums.sapHeatLossType.NotSpecified

        End Select
    End Function
    ''' <summary>
    ''' "N/A" returns 0 without searching. Otherwise the first element with a matching name wins. If
    ''' none matches, ErrorState is set and the function ends without a Return, so it yields 0.
    ''' </summary>
    Public Function FindUValueFromName(glazName As String) As Single
        ' Looks through the myGlazElements collection to find the U-value of the named glazing element
        ' Deal with NA first!
        If glazName = "N/A" Then Return 0
        Dim myGlazElement As clsGlazingElement
        For Each myGlazElement In myGlazElements
            If myGlazElement.Name = glazName Then Return myGlazElement.UValue
        Next
        ErrorAndExit("Data handling error - failed to find glazing element.")
    End Function
    ''' <summary>
    ''' Follows the same rules as FindUValueFromName, but returns the g-value.
    ''' </summary>
    Public Function FindGValueFromName(glazName As String) As Single
        ' Looks through the myGlazElements collection to find the g-value of the named glazing element
        ' Deal with NA first!
        If glazName = "N/A" Then Return 0
        Dim myGlazElement As clsGlazingElement
        For Each myGlazElement In myGlazElements
            If myGlazElement.Name = glazName Then Return myGlazElement.GValue
        Next
        ErrorAndExit("Data handling error - failed to find glazing element.")
    End Function
    ''' <summary>
    ''' The first exact GUID match wins. A miss sets ErrorState and returns Nothing, so callers must
    ''' handle Nothing.
    ''' </summary>
    Public Function FindElementKeyFromGUID(thisGUID As String) As clsElementKey
        For Each myElementKey As clsElementKey In myElementKeyRing
            If myElementKey.GUID = thisGUID Then Return myElementKey
        Next
        ErrorAndExit("Data handling error: Didn't find building element from GUID.")
        Return Nothing
    End Function
    ''' <summary>
    ''' Matching ignores case and skips keys with no name. A miss returns Nothing without setting
    ''' ErrorState, and ReExportReImport relies on that for elements with no key. testName must not
    ''' be Nothing.
    ''' </summary>
    Public Function FindElementKeyFromName(testName As String) As clsElementKey
        Dim myElementKey As clsElementKey
        For Each myElementKey In myElementKeyRing
            If myElementKey.Name IsNot Nothing AndAlso myElementKey.Name.ToUpperInvariant = testName.ToUpperInvariant Then Return myElementKey
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Each point covers a 45° sector centred on it, with bearings in degrees clockwise from north.
    ''' Boundaries belong to the anticlockwise sector, because the tests are strict: exactly 22.5
    ''' gives "N" and 67.5 gives "NE". Values above 337.5, and negative values, give "N". The cases
    ''' must stay in descending order, since the first match is taken.
    ''' </summary>
    Public Function CompassFromOrient(orient As Single) As String
        Select Case orient
            Case Is > 337.5
                Return "N"
            Case Is > 292.5
                Return "NW"
            Case Is > 247.5
                Return "W"
            Case Is > 202.5
                Return "SW"
            Case Is > 157.5
                Return "S"
            Case Is > 112.5
                Return "SE"
            Case Is > 67.5
                Return "E"
            Case Is > 22.5
                Return "NE"
            Case Else
                Return "N"
        End Select
    End Function
    ''' <summary>
    ''' end1 and end2 choose row 0 or row 1 of each edge. Ends (0,0,0) and (2,4,6) give the midpoint
    ''' (1,2,3).
    ''' </summary>
    Public Function PointBetweenLineEnds(edge1(,) As Single, end1 As Integer, edge2(,) As Single, end2 As Integer) As Single()
        Dim thisPoint(0 To 2) As Single
        thisPoint(0) = 0.5 * (edge1(end1, 0) + edge2(end2, 0))
        thisPoint(1) = 0.5 * (edge1(end1, 1) + edge2(end2, 1))
        thisPoint(2) = 0.5 * (edge1(end1, 2) + edge2(end2, 2))
        Return thisPoint
    End Function
    ''' <summary>
    ''' Gives the same distance that PointIsWithin3D compares against its tolerance.
    ''' </summary>
    Public Function PointSeparation(pt1() As Single, pt2() As Single) As Single
        Return Hypot(pt1(0) - pt2(0), pt1(1) - pt2(1), pt1(2) - pt2(2))
    End Function

End Module
