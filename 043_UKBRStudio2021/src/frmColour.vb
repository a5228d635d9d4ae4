' Recolours the zones in every source set's 3D model file, grouping them by HVAC system or by
' output zone group. InitTree builds one row per system or group, plus a grey row for unassigned
' zones, each with a starting colour from GetNextColour; clicking a row's colour cell lets the
' user change it. On OK the rows become a zone GUID to colour map, and each 3D file (or a copy of
' it) is opened, has every zone's colour written, is saved and is optionally opened for viewing.
Imports TAS3D
Imports TPDx2021
Imports UKBRData2021

Public Class frmColour

    ''' <summary>
    ''' The row model shared by InitTree, the grid and btnOK; its rows hold the colours that are
    ''' applied when OK is pressed.
    ''' </summary>
    Dim model As New EDSL.Controls.Tree.TreeModel
    Dim rand As New Random
    ''' <summary>
    ''' Position in the fixed group palette; InitTree resets it to zero and every GetNextColour call
    ''' advances it.
    ''' </summary>
    Dim colIndex As Integer = 0

    Private Sub frmColour_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Choosing the first method raises SelectedIndexChanged, which fills the tree.
        cmbMethod.SelectedIndex = 0 ' HVAC Systems

    End Sub

    ''' <summary>
    ''' Rebuilds the rows for the chosen method. Only the row colours depend on bRand; without it,
    ''' the system and group rows keep an unset colour.
    ''' </summary>
    Private Sub InitTree(Optional bRand As Boolean = False)

        colIndex = 0

        model.Nodes.Clear()

        Select Case cmbMethod.SelectedIndex
            Case 0 ' HVAC System
                For Each sys As HVACSystem In frmMain.myProject.Building.TPDxSource.Systems
                    model.Nodes.Add(New ColourNode With {.Text = sys.Name & " (" & sys.TypeStr & ")",
                                                         .Num = sys.Zones.Count, .Tag = sys})
                Next

            Case 1 ' Output Group
                For Each ss As SourceSet In frmMain.myProject.Building.SourceSets
                    For Each zn As UKBRData2021.ZoneGroup In ss.ZoneGroups
                        ' Only zone groups of type 2 are listed, so zones that sit only in other
                        ' group types receive the unassigned colour.
                        If zn.ZoneGroupType = 2 Then
                            model.Nodes.Add(New ColourNode With {.Text = zn.Name,
                                                         .Num = zn.Zones.Count, .Tag = zn})
                        End If
                    Next
                Next

        End Select

        ' Colours are handed out in row order, so for output groups the first row gets Firebrick,
        ' the second Tomato, and after eleven rows random colours follow.
        If bRand Then
            For Each n As ColourNode In model.Nodes
                n.SetColour(GetNextColour(n.Tag))
            Next
        End If

        ' Unassigned
        Dim un As New ColourNode With {.Text = "Unassigned Zones", .Num = "-", .Tag = Nothing}
        ' This row is added last with a Nothing tag, and btnOK takes its colour as the default for
        ' zones that belong to no listed row.
        un.SetColour(Color.Gray)
        model.Nodes.Add(un)

        tvwGroups.Model = model

    End Sub

    Private Sub cmbMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMethod.SelectedIndexChanged

        InitTree(bRand:=True)

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' Loop through source files
        For Each ss As SourceSet In frmMain.myProject.Building.SourceSets

            Dim fp As String = ss.SourceT3D.FilePath, fpout As String = fp
            ' fpout is the file actually edited: the original, or with Copy chosen, a copy beside
            ' it. Example: b.t3d gives b[recoloured].t3d, and an earlier copy of that name is
            ' overwritten.
            If radCopy.Checked Then
                fpout = IO.Path.ChangeExtension(fp, Nothing) & "[recoloured]" & IO.Path.GetExtension(fp)
                IO.File.Copy(fp, fpout, True)
            End If
            ' A file that cannot be opened ends the whole handler, so the remaining source sets
            ' are not processed either.
            If Not EDSL.Controls.FileAccess.TryOpenFile(fpout) Then Return


            ' Get dictionary of zoneguid/colour from model
            Dim dicCol As New Dictionary(Of String, Color), defaultColour As New Color
            ' The map is rebuilt for each source set from the same rows. Dictionary.Add throws if
            ' one zone GUID appears under two rows, for example a zone listed in two groups.
            Select Case cmbMethod.SelectedIndex
                Case 0 ' HVAC System
                    For Each cn As ColourNode In model.Nodes
                        Dim sys As HVACSystem = cn.Tag
                        If Not sys Is Nothing Then
                            For Each zn As TPDx2021.Zone In sys.Zones
                                dicCol.Add(zn.GUID, cn.GetColour)
                            Next
                        Else
                            ' Only the tagless unassigned row reaches here; it sets the colour
                            ' given to every zone missing from the map.
                            defaultColour = cn.GetColour
                        End If
                    Next
                Case 1 ' Output Group
                    For Each cn As ColourNode In model.Nodes
                        Dim og As UKBRData2021.ZoneGroup = cn.Tag
                        If Not og Is Nothing Then
                            For Each zn As UKBRData2021.Zone In og.Zones
                                dicCol.Add(zn.GUID, cn.GetColour)
                            Next
                        Else
                            defaultColour = cn.GetColour
                        End If
                    Next
            End Select

            ' Open document
            Dim t3dDoc As T3DDocument = Nothing
            EDSL.Controls.Retry.RetryAction(Sub()
                                                t3dDoc = New T3DDocument
                                            End Sub, 5, 100)
            ' The Finally block releases the COM document even when opening, colouring or saving
            ' throws.
            Try
            t3dDoc.Open(fpout)


            ' Zones are fetched by index starting at 1 until GetZone returns Nothing, so the loop
            ' stops at the first index with no zone.
            Dim zonei As Integer = 1
            While Not t3dDoc.Building.GetZone(zonei) Is Nothing

                ' Get colour from dictionary
                ' If not present then assign default colour
                Dim thisZone As TAS3D.Zone = t3dDoc.Building.GetZone(zonei)
                ' A zone whose GUID is not in the map takes the unassigned row's colour.
                If dicCol.ContainsKey(thisZone.GUID) Then
                    thisZone.colour = ColorToColorRef(dicCol.Item(thisZone.GUID))
                Else
                    thisZone.colour = ColorToColorRef(defaultColour)
                End If

                zonei += 1

            End While

            ' Save document
            t3dDoc.Save(fpout)
            Finally
            EDSL.Controls.FileAccess.ClearCOMObject(t3dDoc)
            t3dDoc = Nothing
            End Try

            ' Open document
            If chkOpen.Checked Then
                ' Wait for file to unlock
                Threading.Thread.Sleep(5000)
                ' After the wait the file is checked again, and a failure ends the handler for all
                ' remaining source sets.
                If Not EDSL.Controls.FileAccess.TryOpenFile(fpout) Then Return
                System.Diagnostics.Process.Start(fpout)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Packs the colour as a Windows COLORREF with red in the low byte, then green, then blue, and
    ''' drops alpha. Example: Gold (255, 215, 0) gives 255 + 215 * 256 = 55295.
    ''' </summary>
    Private Function ColorToColorRef(col As System.Drawing.Color) As UInteger
        Return col.R + (col.G * 256) + (col.B * 256 * 256)
    End Function

    ''' <summary>
    ''' Only clicks in the Colour column open the dialog. The clicked row's Tag holds its
    ''' ColourNode, and Refresh redraws the swatch with the new colour.
    ''' </summary>
    Private Sub tvwGroups_NodeMouseClick(sender As Object, e As EDSL.Controls.Tree.TreeNodeAdvMouseEventArgs) Handles tvwGroups.NodeMouseClick

        If e.Control.ParentColumn.Header = "Colour" Then
            If dlgColour.ShowDialog = DialogResult.OK Then
                Dim cnode As ColourNode = e.Node.Tag
                cnode.SetColour(dlgColour.Color)
                tvwGroups.Refresh()
            End If
        End If

    End Sub

    ''' <summary>
    ''' For HVAC systems the colour depends only on the system type, so systems of the same type
    ''' share a colour, and a type not listed returns an empty Color. For groups it walks a fixed
    ''' list of eleven colours, then random ones. colIndex advances in both cases.
    ''' </summary>
    Public Function GetNextColour(Optional obj As Object = Nothing) As System.Drawing.Color

        If cmbMethod.SelectedIndex = 0 Then
            ' We can use a known colour scheme
            Dim sys As HVACSystem = obj
            Select Case sys.Type
                Case tpdxEnums.SystemType.sysCAVRooftop
                    GetNextColour = Color.LimeGreen
                Case tpdxEnums.SystemType.sysCAVReheat
                    GetNextColour = Color.PaleGreen
                Case tpdxEnums.SystemType.sysCAVTerminal
                    GetNextColour = Color.MediumSpringGreen
                Case tpdxEnums.SystemType.sysVAV
                    GetNextColour = Color.Cyan
                Case tpdxEnums.SystemType.sysDisplacementVent
                    GetNextColour = Color.LightCyan
                Case tpdxEnums.SystemType.sysFATVAV
                    GetNextColour = Color.Firebrick
                Case tpdxEnums.SystemType.sysVRF
                    GetNextColour = Color.OrangeRed
                Case tpdxEnums.SystemType.sysFancoil
                    GetNextColour = Color.Tomato
                Case tpdxEnums.SystemType.sysFancoilHeatingOnly
                    GetNextColour = Color.Gold
                Case tpdxEnums.SystemType.sysFancoilGrp
                    GetNextColour = Color.DeepPink
                Case tpdxEnums.SystemType.sysMechVent
                    GetNextColour = Color.HotPink
                Case tpdxEnums.SystemType.sysMechVentRecirc
                    GetNextColour = Color.Indigo
                Case tpdxEnums.SystemType.sysVRFMechVent
                    GetNextColour = Color.Purple
                Case tpdxEnums.SystemType.sysVRFGrpMechVent
                    GetNextColour = Color.Honeydew
                Case tpdxEnums.SystemType.sysNatVent
                    GetNextColour = Color.Khaki
                Case tpdxEnums.SystemType.sysMixedMode
                    GetNextColour = Color.Sienna
                Case tpdxEnums.SystemType.sysChilledCeilingChilledBeam
                    GetNextColour = Color.Maroon
            End Select
        Else

            ' Use the next colour in the list, then random colours
            Select Case colIndex
                Case 0
                    GetNextColour = Color.Firebrick
                Case 1
                    GetNextColour = Color.Tomato
                Case 2
                    GetNextColour = Color.Gold
                Case 3
                    GetNextColour = Color.LimeGreen
                Case 4
                    GetNextColour = Color.SteelBlue
                Case 5
                    GetNextColour = Color.Indigo
                Case 6
                    GetNextColour = Color.Violet
                Case 7
                    GetNextColour = Color.Olive
                Case 8
                    GetNextColour = Color.PowderBlue
                Case 9
                    GetNextColour = Color.Brown
                Case 10
                    GetNextColour = Color.DeepPink
                ' From the twelfth call onwards (colIndex 11 and above), every group gets a random
                ' colour.
                Case Else
                    GetNextColour = GetRandomColour()
            End Select

        End If

        colIndex += 1

    End Function

    ''' <summary>
    ''' Keeps drawing random RGB colours until one has saturation of at least 0.8 or brightness of
    ''' at least 0.6. Example: (40, 40, 40) has saturation 0 and brightness about 0.16, so it is
    ''' drawn again.
    ''' </summary>
    Public Function GetRandomColour() As System.Drawing.Color
        Dim col As Color
        Do
            ' Generate random colour
            col = Color.FromArgb(rand.Next(0, 256), rand.Next(0, 256), rand.Next(0, 256))
        Loop While col.GetSaturation < 0.8 And col.GetBrightness < 0.6 ' Reject colours which are neither vibrant nor bright
        Return col
    End Function

    ''' <summary>
    ''' One row of the colour tree: Text, Num (the zone count, or "-" for the unassigned row), Tag
    ''' (the system or group) and the chosen colour.
    ''' </summary>
    Private Class ColourNode
        Inherits EDSL.Controls.Tree.Node

        Private numberField As String
        Private colField As Color

        Public Property Num As String
            Get
                Return numberField
            End Get
            Set(value As String)
                numberField = value
            End Set
        End Property

        ''' <summary>
        ''' Every read builds a new 16x16 bitmap with a black border, the colour inside and a small
        ''' white corner mark around a patch of the colour; the bitmap is not cached.
        ''' </summary>
        Public ReadOnly Property Col As System.Drawing.Image
            Get
                Dim thisImage As New Bitmap(16, 16, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                Using g As Graphics = Graphics.FromImage(thisImage), bBlack As New SolidBrush(Color.Black), bCol As New SolidBrush(colField), bWhite As New SolidBrush(Color.White)
                    g.FillRectangle(bBlack, New Rectangle(1, 1, 14, 14))
                    g.FillRectangle(bCol, New Rectangle(2, 2, 12, 12))
                    g.FillRectangle(bWhite, New Rectangle(4, 4, 3, 3))
                    g.FillRectangle(bCol, New Rectangle(5, 5, 2, 2))
                End Using
                Return thisImage
            End Get
        End Property

        Public Sub SetColour(clr As Color)
            colField = clr
        End Sub
        Public Function GetColour() As Color
            Return colField
        End Function

    End Class

End Class
