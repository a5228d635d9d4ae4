Imports SAPGeom

Public Class GeometryRuleTests

    Private Shared Function VH(ParamArray pts As Single()) As clsSGVertexHolder
        Dim v As New clsSGVertexHolder()
        For i = 0 To pts.Length \ 3 - 1
            v.AddVertex(pts(3 * i), pts(3 * i + 1), pts(3 * i + 2))
        Next
        Return v
    End Function

    <Fact>
    Public Sub TwoDPoly_LaysSlopedOutlineFlatKeepingItsArea()
        ' a 2 x 3 rectangle sloping at 45 degrees: true area 6
        Dim h As Single = CSng(3 / Math.Sqrt(2))
        Dim flat = modRoomGeom.TwoDPolyFromVH(VH(0, 0, 0, 2, 0, 0, 2, h, h, 0, h, h))
        Assert.Equal(4L, flat.NumVerts)
        Assert.Equal(6.0F, modRoomGeom.Area2DPoly(flat), 3)
        Assert.Equal(3.0F, flat.Separation(1, 2), 3)
        ' a level outline keeps its own X and Y
        Dim level = modRoomGeom.TwoDPolyFromVH(VH(1, 1, 5, 3, 1, 5, 3, 2, 5))
        Assert.Equal(3.0F, level(1))
        Assert.Equal(2.0F, level.Y(2))
    End Sub

    <Fact>
    Public Sub Twists_AreCutOutOrLeftAlone()
        ' a bow-tie (0,0),(2,2),(2,0),(0,2): the crossing (1,1) replaces (2,2) and (2,0) goes
        Dim bowtie As New clsFlatPolygon()
        For Each p In {({0F, 0F}), ({2F, 2F}), ({2F, 0F}), ({0F, 2F})} : bowtie.AddCoord(p(0), p(1)) : Next
        bowtie.AddCoord(0, 1)
        Dim kit = modRoomGeom.CutOffSimpleTwists(bowtie, bowtie.NumVerts - 1)
        Assert.NotNull(kit)
        Assert.Equal(0L, kit.KitSize)
        Assert.Equal(4L, bowtie.NumVerts)
        Assert.Equal({1.0F, 1.0F}, bowtie.GetPoint(1))
        ' a plain square has no twist of either kind
        Dim square As New clsFlatPolygon()
        For Each p In {({0F, 0F}), ({1F, 0F}), ({1F, 1F}), ({0F, 1F})} : square.AddCoord(p(0), p(1)) : Next
        Assert.Null(modRoomGeom.CutOffSimpleTwists(square, 3))
        Assert.Null(modRoomGeom.CutOffBigTwists(square, 3))
        ' a point off the plane of the others is caught
        Assert.True(modRoomGeom.AllPointsCoPlanar(VH(0, 0, 0, 1, 0, 0, 1, 1, 0, 0, 1, 0)))
        Assert.False(modRoomGeom.AllPointsCoPlanar(VH(0, 0, 0, 1, 0, 0, 1, 1, 0.5F, 0, 1, 0)))
    End Sub

End Class
