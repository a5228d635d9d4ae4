''' <summary>
''' Builds a Tas3D model from the parsed IDF data and saves it, then Export3DtoTBD exports it to a
''' TBD file. CreateGeometry creates one building element per named, non-shading TBD building
''' element, one window type per distinct glazing group and one zone per IDF zone. It then passes
''' each surface and its openings to the IDF importer before saving. A single GlazingHelper list is
''' used both to create window types and to look up the type for each opening. Export3DtoTBD reopens
''' the file saved at PM.Tas3DPath, so it must run after CreateGeometry.
''' </summary>
Module modTas3D
    ''' <summary>
    ''' One distinct glazing group: the IDF pane and frame names, the frame thickness, the Tas3D
    ''' window created for the group (WT) and the name it is exported under.
    ''' </summary>
    Private Class GlazingHelper
        Public WT As TAS3D.window
        Public NamePaneIDF As String
        Public NameFrameIDF As String
        Public FrameThicknessMM As Single
        ''' <summary>
        ''' This placeholder stays until RenameGlazingHelpers runs. It never equals a marked name,
        ''' so helpers not yet renamed are not counted there.
        ''' </summary>
        Public NameToExport As String = "Dummy Window Name"
        Public Sub New(ByVal paneName As String, ByVal frameName As String, ByVal frameThickMM As Single)
            NamePaneIDF = paneName
            NameFrameIDF = frameName
            FrameThicknessMM = frameThickMM
        End Sub
        Public Function Match(ByVal gh As GlazingHelper) As Boolean
            If NamePaneIDF <> gh.NamePaneIDF Then Return False
            If NameFrameIDF <> gh.NameFrameIDF Then Return False
            ' Thickness is compared through IsWithin with 2.5 rather than exactly, so frames of
            ' nearly equal thickness share one window type.
            If Not IsWithin(2.5F, FrameThicknessMM, gh.FrameThicknessMM) Then Return False
            Return True
        End Function
    End Class
    Private Function CreateNullElement(ByVal build As TAS3D.Building) As TAS3D.Element
        ' This ghost Air element is created at most once by CreateGeometry and shared by every
        ' surface whose ConstructionIndex is -789.
        Dim ea = build.AddElement("Air", 0, 0)
        ea.ghost = True
        Return ea
    End Function
    Private Function RetrieveTas3DElement(ByVal PM As clsProjectManager, ByVal bes As List(Of TAS3D.Element), ByVal names As List(Of String),
                                          ByVal s As clsIDFSurface) As TAS3D.Element
        Dim b As TAS3D.Element
        Dim bename = PM.IDF.TBDBEs(CInt(s.BEIndex)).Name
        ' bes and names are parallel lists filled together in CreateGeometry. Nothing is returned
        ' when the surface's building element was skipped there, for example a shading or unnamed
        ' element.
        For i = 0 To names.Count - 1
            If names(i) = bename Then
                b = bes(i)
                Return b
            End If
        Next
        Return Nothing
    End Function
    Private Sub RenameGlazingHelpers(ByVal ghs As List(Of GlazingHelper))
        For Each gh In ghs
            Dim j = 0
            ' The marker keeps StringWithoutTrailingNumber from stripping a number that is part of
            ' the construction name, because a token such as 2#T#A#S#I#D#F is not numeric. Helpers
            ' not yet renamed still hold the placeholder, so j counts only earlier helpers with
            ' the same pane. For example, three helpers with pane G end up as G, G 2 and G 3.
            Dim nam = gh.NamePaneIDF & "#T#A#S#I#D#F"
            For Each gh2 In ghs
                If StringWithoutTrailingNumber(gh2.NameToExport) = nam Then
                    j += 1
                End If
            Next
            If j > 0 Then
                gh.NameToExport = nam & " " & CStr(j + 1)
            Else
                gh.NameToExport = nam
            End If
        Next
        For Each gh In ghs
            gh.NameToExport = gh.NameToExport.Replace("#T#A#S#I#D#F", "")
        Next
    End Sub
    Private Function StringWithoutTrailingNumber(ByVal os As String) As String
        ' Drops a final space-separated numeric token, so A B 3 becomes A B. A single token, or a
        ' non-numeric last token, returns the input unchanged.
        Dim SPA = os.Split(CChar(" "))
        If SPA.Count <= 1 Then Return os
        Dim i = SPA.Count - 1
        If IsNumeric(SPA(i)) Then
            i -= 1
        Else
            Return os
        End If
        Dim es = SPA(0)
        For j = 1 To i
            es &= " " & SPA(j)
        Next
        Return es
    End Function
    Private Function RetrieveTas3DWindowType(ByVal PM As clsProjectManager, ByVal ghs As List(Of GlazingHelper), ByVal fs As clsIDFFenestrationSurface) As TAS3D.window
        ' Returns the first helper in list order that matches, the same order CheckForGlazingMatch
        ' used, so each opening gets the window type its group was created under. This relies on
        ' the list already holding a match for every fenestration surface.
        Dim g = RetrieveGlazingMatch(ghs, MakeTestGH(PM, fs))
        Return g.WT
    End Function
    Private Sub CheckForGlazingMatch(ByVal ghs As List(Of GlazingHelper), ByVal testGH As GlazingHelper)
        For Each gh In ghs
            ' A new helper is stored only when no existing helper matches it.
            If gh.Match(testGH) = True Then
                Return
            End If
        Next
        ghs.Add(testGH)
    End Sub
    Private Function RetrieveGlazingMatch(ByVal ghs As List(Of GlazingHelper), ByVal testGH As GlazingHelper) As GlazingHelper
        For Each gh In ghs
            If gh.Match(testGH) = True Then
                Return gh
            End If
        Next
        Return Nothing
    End Function
    Private Function MakeTestGH(ByVal PM As clsProjectManager, ByVal fs As clsIDFFenestrationSurface) As GlazingHelper
        Return New GlazingHelper(fs.ConstructionName, fs.FrameAndDividerName, fs.AverageFrameThicknessMM(PM))
    End Function
    Public Sub CreateGeometry(ByVal PM As clsProjectManager)
        Dim t3d As TAS3D.T3DDocument
        t3d = New TAS3D.T3DDocument
        t3d.Create()
        Dim build = t3d.Building
        PM.GUID3D = build.GUID
        Dim bes As New List(Of TAS3D.Element)
        Dim names As New List(Of String)
        Dim i = 0
        For Each be In PM.IDF.TBDBEs
            If Not String.IsNullOrEmpty(be.Name) Then
                If be.BEType <> TBD.BuildingElementType.Shading_Fixed Then
                    If be.BEType <> TBD.BuildingElementType.Shading_Detached Then
                        ' Shading element types get no Tas3D element. i advances only for added
                        ' elements, so colour indexes stay consecutive.
                        Dim be3 = build.AddElement(be.Name, NewColourFromIndex(i), be.ThicknessM(PM))
                        bes.Add(be3)
                        names.Add(be.Name)
                        be3.description = "Imported from IDF"
                        be3.BEType = EnumsBETypeTBDtoTas3D(be.BEType)
                        be3.ground = be.isGround()
                        i += 1
                    End If
                End If
            End If
        Next

        Dim ghs As New List(Of GlazingHelper)
        For Each fs In PM.IDF.FenestrationSurfaces
            CheckForGlazingMatch(ghs, MakeTestGH(PM, fs))
        Next
        RenameGlazingHelpers(ghs)
        For Each gh In ghs
            ' Window width and height in metres are four times the frame thickness, with a minimum
            ' of one metre. A 50 mm frame gives 1.0, and a 300 mm frame gives 1.2.
            Dim wthk = Math.Max(1000, gh.FrameThicknessMM * 4)
            wthk /= 1000
            Dim windowtype = build.AddWindow(gh.NameToExport, 5, &HFF0000UI, wthk, wthk, 1)
            windowtype.frameWidth = gh.FrameThicknessMM / 1000.0
            gh.WT = windowtype
        Next

        ' Deleting index 1 repeatedly empties the collection because the remaining items move down
        ' after each deletion.
        Do Until build.GetZone(1) Is Nothing
            build.GetZone(1).Delete()
        Loop
        Do Until build.GetZoneSet(1) Is Nothing
            build.GetZoneSet(1).Delete()
        Loop
        Dim zs = build.AddZoneSet("IDF Zones", "Imported from IDF", 0)
        i = 0
        ' Zones are added in IDF order, so IDF zone index n becomes Tas3D zone n+1, which is why
        ' ParentZoneIndex and OtherZoneIndex get one added below.
        For Each z In PM.IDF.Zones
            Dim zz = zs.AddZone()
            zz.name = z.Name
            zz.colour = NewColourFromIndex(i)
            i += 1
        Next
        Dim ghost As TAS3D.Element = Nothing
        Dim t3dImp As TAS3D.WrImportIDF
        t3dImp = t3d.CreateIDFImport()
        For Each surf In PM.IDF.Surfaces
            ' Reverse sides are skipped because the internal surface is added once, with both
            ' zones, through AddInternalSurface.
            If surf.IsTheReverseSide = False Then
                Dim zoneidx = surf.ParentZoneIndex + 1
                Dim t3dzone = build.GetZone(zoneidx)
                Dim arr = surf.Tas3DInputArray(PM)
                Dim t3del As TAS3D.Element = Nothing
                If surf.ConstructionIndex = -789 Then
                    If ghost Is Nothing Then
                        ghost = CreateNullElement(build)
                    End If
                    t3del = ghost
                Else
                    t3del = RetrieveTas3DElement(PM, bes, names, surf)
                End If
                Dim sType = surf.TBDSurfType(PM)
                ' Surface types other than 0, 1, 3 and 4 add no surface, but their openings are
                ' still passed to AddOpening.
                Select Case sType
                    Case 0, 1
                        t3dImp.AddSurface(t3dzone, t3del, False, False, arr)
                    Case 3
                        Dim orzoneidx = surf.OtherZoneIndex + 1
                        Dim orzone = build.GetZone(orzoneidx)
                        t3dImp.AddInternalSurface(t3dzone, orzone, t3del, False, arr)
                    Case 4
                        t3dImp.AddSurface(t3dzone, t3del, False, True, arr)
                End Select
                For Each fsidx In surf.FenSurfIndex
                    Dim opening = PM.IDF.FenestrationSurfaces(CInt(fsidx))
                    Dim opArr = opening.Tas3DInputArray(PM)
                    t3dImp.AddOpening(RetrieveTas3DWindowType(PM, ghs, opening), opArr)
                Next
            End If
        Next
        ' Adds TBD building elements named after each window type, with a -pane suffix and, only
        ' when a frame construction exists, a -frame suffix. The pane entry is flagged with
        ' AdjustConstructionIndex -789.
        If PM.useTBD Then
            For Each gh In ghs
                Dim newtbdbe = New clsIDFTBDBuildingElement
                newtbdbe.Name = gh.NameToExport & "-pane"
                newtbdbe.AdjustConstructionIndex = -789
                newtbdbe.ConstructionName = gh.NamePaneIDF
                newtbdbe.ConstructionIndex = ConstructionNameToIndex(PM, gh.NamePaneIDF, False)
                PM.IDF.TBDBEs.Add(newtbdbe)
                If Not String.IsNullOrEmpty(gh.NameFrameIDF) Then
                    newtbdbe = New clsIDFTBDBuildingElement
                    newtbdbe.Name = gh.NameToExport & "-frame"
                    newtbdbe.ConstructionName = gh.NameFrameIDF
                    PM.IDF.TBDBEs.Add(newtbdbe)
                End If
            Next
        End If
        t3dImp.CreateImportedModel()

        t3d.SetUseBEWidths(False)

        t3d.Save(PM.Tas3DPath)
        t3d.Close()
        ' The COM reference is released only after the document has been saved and closed.
        If System.Runtime.InteropServices.Marshal.IsComObject(t3d) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(t3d)
    End Sub
    Public Sub Export3DtoTBD(ByVal PM As clsProjectManager)
        Dim t3d As TAS3D.T3DDocument
        t3d = New TAS3D.T3DDocument
        t3d.Open(PM.Tas3DPath)
        ' The Tas3D file is saved again after the export, then closed, and its COM reference is
        ' released.
        t3d.Export(0, 0, 0, 1, 1, 1, PM.TBDPath, 0)
        t3d.Save(PM.Tas3DPath)
        t3d.Close()
        If System.Runtime.InteropServices.Marshal.IsComObject(t3d) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(t3d)
    End Sub
End Module
