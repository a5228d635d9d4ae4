Imports TAS3D

Public Class pnlZoneSelection
	Inherits pnlBase
	'this should keep a track of Node Icons, so from colincludeexclude to zoneNodes and set it's appropriate icon

    Private colZoneNodes As Dictionary(Of Guid, ZoneNode) = Nothing
	Private colIncludeExclude As Collection = Nothing
	Private zonesModel As EDSL.Controls.Tree.TreeModel

	Public alreadySetup As Boolean = False

    Private colZoneGroups As Collection
	Private Class ZoneGroup
		Public zones As New Collection
		Public name As String
	End Class
    Private selectionHelper As ZoneSelectionHelper

	Public Overrides Function Initialise() As Boolean
		btnExportList.FlatAppearance.BorderSize = 0
		btnImportList.FlatAppearance.BorderSize = 0
		' alreadySetup stays False after a failure, so the next Initialise retries setupPanel.
		If alreadySetup = False Then

			Try
				setupPanel()
				alreadySetup = True
            Catch NullEx As NullReferenceException
                Return False
            Catch ex As Exception
				MsgBox(ex.ToString)
                Return False
            End Try

		End If
		Return True
	End Function

    Private Sub setupPanel()
		' Column 0 is hidden by zeroing its width, not by removing it.
		TableLayoutPanel1.ColumnStyles(0).SizeType = SizeType.Absolute
		TableLayoutPanel1.ColumnStyles(0).Width = 0
        colZoneNodes = Nothing
        colIncludeExclude = Nothing
        zonesModel = Nothing
		colZoneGroups = Nothing
		Dim curPhyGroup As ZoneGroup
        Dim bDeleteT3D = False
    Dim dt3d As TAS3D.T3DDocument = Nothing
        zonesModel = New EDSL.Controls.Tree.TreeModel

		Try
			If T3dActiveDoc Is Nothing Then
				checkFileAccessible(theApp.WzdData.t3dRootPath)
                dt3d = TasPeerWCFComm.AutomationHelper.CreateInstanceT3D(10, 50)
                bDeleteT3D = True
                If Not dt3d.Open(theApp.WzdData.t3dRootPath) Then
                    Throw New Exception("Couldn't open T3D file")
                End If
                bDeleteT3D = True
            Else
                dt3d = T3dActiveDoc
                bDeleteT3D = False
            End If
        Catch
            ' Any open failure leaves dt3d Nothing. The GetZoneSet call below then throws
            ' NullReferenceException, which Initialise swallows and returns False with no message.
            If bDeleteT3D AndAlso dt3d IsNot Nothing Then
                EDSL.Controls.FileAccess.ClearCOMObject(dt3d)
            End If
            dt3d = Nothing
        End Try

        Try
        TreeViewAdv1.Model = zonesModel

        Dim iZoneCounter As Integer = 1 'zones are one based

        colZoneNodes = New Dictionary(Of Guid, ZoneNode)
        colIncludeExclude = New Collection
        Dim multipleGroups As New Dictionary(Of String, Integer) 'key: zone GUID, value: included group number
        Dim numGroups As Integer = 1
        Select Case theApp.wzdType
            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.Daylighting : numGroups = 1
            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.Solar
                Me.grpNoZonesInGroups.Visible = True
                txtNumberGroups.Text = theApp.WzdData.ZoneGroupSize
                ' Uses dt3d, which is the active document or the one opened from the root path.
                ' If dt3d is Nothing, the exception this throws is caught in Initialise.
                multipleGroups = GetSortList(dt3d, CInt(txtNumberGroups.Text))
                ' Max throws on an empty map, which happens when the TBD has no zones.
                numGroups = multipleGroups.Values.Max
        End Select

        Dim includeNodes() As IncludeExcludeNode = Nothing
        'includenode(0) is unused so that numGroups is the same as index no
        ReDim includeNodes(numGroups)

        For x = 1 To numGroups
            includeNodes(x) = New IncludeExcludeNode("Included" & x)
            includeNodes(x).Tag = includeNodes(x)
            includeNodes(x).IsIncluded = True
            ' The keys "Include1".."IncludeN" and "Exclude" are looked up by name in the zone loop
            ' and in fillUpTable.
            colIncludeExclude.Add(includeNodes(x), "Include" & x)
            zonesModel.Nodes.Add(includeNodes(x))
        Next

        Dim excludeNode As New IncludeExcludeNode("Excluded")
        excludeNode.IsIncluded = False
        excludeNode.Tag = excludeNode
        colIncludeExclude.Add(excludeNode, "Exclude")
        zonesModel.Nodes.Add(excludeNode)

        ' The helper is given only group 1's include node.
        selectionHelper = New ZoneSelectionHelper(Me, TreeViewAdv1, RightClickMenu, includeNodes(1), excludeNode, IncludeToolStripMenuItem, ExcludeToolStripMenuItem)

        'Get the Physical group and add to the collection
        colZoneGroups = New Collection

        Dim iGroupZone As Integer = 1
        ' Zone sets are keyed by name. A duplicate name makes Collection.Add throw.
        Do Until dt3d.Building.GetZoneSet(iGroupZone) Is Nothing
            curPhyGroup = New ZoneGroup
            curPhyGroup.name = dt3d.Building.GetZoneSet(iGroupZone).name
            colZoneGroups.Add(curPhyGroup, curPhyGroup.name)
            iGroupZone += 1
        Loop

        Do Until dt3d.Building.GetZone(iZoneCounter) Is Nothing

            Dim curzone As TAS3D.Zone = dt3d.Building.GetZone(iZoneCounter)
            ' Zones with isUsed = 0 get no node and are invisible to every later step.
            If curzone.isUsed = 0 Then

                iZoneCounter += 1

            Else

                Dim zoneNode As New ZoneNode(curzone.name, New Guid(curzone.GUID), zoneIcons, ZoneNode.iconstate.zoneExcluded, curzone.zoneSet.name)
                zoneNode.Tag = zoneNode

                ' The zone's set name must already be a key from the loop above, or this throws.
                colZoneGroups(curzone.zoneSet.name).zones.add(zoneNode)

                ' Dictionary.Add throws if two zones share a GUID.
                colZoneNodes.Add(New Guid(curzone.GUID), zoneNode) 'create a dictionary of all the zones in the t3d
                'figure out which group is relevant for this zone
                'check to see if the zone exists in the multipleGroups collection
                Dim foundGroupNumber As Integer = 0
                ' In single-group mode every zone starts excluded.
                If numGroups = 1 Then
                    colIncludeExclude("Exclude").Nodes.add(zoneNode)
                    excludeNode.zoneNodeCollection.Add(New Guid(curzone.GUID), zoneNode)
                Else
                    For Each kvp As KeyValuePair(Of String, Integer) In multipleGroups
                        ' The GUID is compared as text, so the TBD's GUID string must match the
                        ' T3D's exactly.
                        If curzone.GUID = kvp.Key Then
                            foundGroupNumber = kvp.Value
                            colIncludeExclude("Include" & foundGroupNumber).Nodes.add(zoneNode)
                            includeNodes(foundGroupNumber).zoneNodeCollection.Add(New Guid(curzone.GUID), zoneNode)
                        End If
                    Next
                End If
                iZoneCounter += 1

            End If

        Loop

        selectionHelper.SortAllNodes()

        TreeViewAdv1.ExpandAll()

        Finally
        ' Only a document opened here is released. The active document belongs to the caller.
        If bDeleteT3D AndAlso dt3d IsNot Nothing Then
            EDSL.Controls.FileAccess.ClearCOMObject(dt3d)
        End If
        dt3d = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Exports the T3D to a temporary TBD and returns a map of zone GUID to group number, starting
    ''' at 1. Throws if t3dFile is Nothing or the TBD cannot be opened.
    ''' </summary>
    Public Function GetSortList(ByVal t3dFile As T3DDocument, ByVal ZonesPerFile As Integer) As Dictionary(Of String, Integer)
        Dim aInteger As Integer
        Dim aZone As TBD.zone = Nothing
        Dim tbdSort As TBD.TBDDocument
        Dim elementCount As Integer = 1
        ' t3dSplit is shared state that AssignGroupT3D reads and writes, so it is reset on every
        ' call.
        t3dSplit.transElements = New Dictionary(Of String, Boolean)
        Dim sTBDImage As String
        Dim tempT3D As TAS3D.Element

        sTBDImage = My.Computer.FileSystem.CombinePath(IO.Path.GetTempPath(), "temp.tbd")
        t3dSplit.sortList = New Dictionary(Of String, Integer)

        If t3dFile Is Nothing Then
            Throw New Exception("Invalid T3D")
        End If
        Do Until t3dFile.Building.GetElement(elementCount) Is Nothing
            tempT3D = t3dFile.Building.GetElement(elementCount)
            t3dSplit.transElements.Add(tempT3D.GUID, tempT3D.transparent)
            elementCount += 1
        Loop
        ' Removing the old image first means a failed export makes the open below fail, rather
        ' than reading a previous run's file.
        If System.IO.File.Exists(sTBDImage) Then
            System.IO.File.Delete(sTBDImage)
        End If
        'changeString Buildings, Troom, engine and location.
        '(returns boolean: true or false)
        '1: export buildings as 3d
        '1: export zones
        '1: export surfaces
        '1:export openings
        '0: fair faced surfaces
        '1: incude context
        '"TBDImage.tbd" tbd file name w/ path
        '0: no cooled zones
        '0 no evaluation data
        '0: "" engine version
        t3dFile.ExportNew(1, 1, 1, 1, 0, 1, sTBDImage, 0, 0, 0)
        tbdSort = New TBD.TBDDocument
        If Not tbdSort.open(sTBDImage) Then
            Throw New Exception("Sort: Could not open generated TBD.")
        End If

        ' TBD zones are indexed from 0, unlike the one-based T3D zones in setupPanel.
        aInteger = 0
        Do Until tbdSort.Building.GetZone(aInteger) Is Nothing
            t3dSplit.sortList.Add(tbdSort.Building.GetZone(aInteger).GUID, -1)
            aInteger = aInteger + 1
        Loop
        'to start off the first group of zones
        t3dSplit.curGroup = 1
        t3dSplit.numZonesInCurGroup = 0
        'goes through the list of zones in sortList and makes a list of groups and zones
        aInteger = 0
        Do Until tbdSort.Building.GetZone(aInteger) Is Nothing
			aZone = tbdSort.Building.GetZone(aInteger)
            ' The size check runs before the zone is examined, including zones already assigned.
            ' With ZonesPerFile of 0 or less, a new group number is taken on every zone visited,
            ' so group numbers can have gaps.
            If t3dSplit.numZonesInCurGroup >= ZonesPerFile Then
                t3dSplit.curGroup = t3dSplit.curGroup + 1
                t3dSplit.numZonesInCurGroup = 0
            End If
            If t3dSplit.sortList.Item(aZone.GUID) = -1 Then 'means didn't find zone
                AssignGroupT3D(aZone, "")
            End If
            aInteger = aInteger + 1
        Loop
        EDSL.Controls.FileAccess.ClearCOMObject(tbdSort)
        If System.IO.File.Exists(sTBDImage) Then
            System.IO.File.Delete(sTBDImage)
        End If

        Return t3dSplit.sortList

    End Function

    ''' <summary>
    ''' Flood-fills the current group through linked surfaces, so zones joined by transparent or
    ''' linked surfaces always share a group. A group can therefore exceed ZonesPerFile. For
    ''' example, with ZonesPerFile = 3, a zone linked to four others makes a group of 5, and the
    ''' next unassigned zone starts group 2.
    ''' </summary>
    Private Sub AssignGroupT3D(ByRef curZone As TBD.zone, Optional ByVal whereFrom As String = "")

        Dim zonesurface As TBD.zoneSurface = Nothing
        Dim tempSurface As TBD.zoneSurface
        Dim aZone As TBD.zone
        Dim sIndex As Integer = 0
        ' The -1 check is the only guard against revisiting a zone, so it is what stops the
        ' recursion from looping forever between linked zones. Each zone is assigned once, to
        ' whatever group is current.
        If t3dSplit.sortList(curZone.GUID) = -1 Then
            t3dSplit.sortList.Item(curZone.GUID) = t3dSplit.curGroup
            t3dSplit.numZonesInCurGroup = t3dSplit.numZonesInCurGroup + 1
            sIndex = 0

            Do Until curZone.GetSurface(sIndex) Is Nothing
                zonesurface = curZone.GetSurface(sIndex)
                ' Composite surfaces are never followed, so the walk does not recurse through
                ' them.
                If zonesurface.type <> TBD.SurfaceType.SurfaceTypeSurfaceComposite Then 'should avoid the recursive stack limit, idiot proof for a composite surface
                    'If the boundary condition is adiabatic the link to the zone will be through another plane (Modelled
                    'as a gap in the TBD, normally this will happen between 2 zones with
                    'an adiabatic surface between them and another zone)
                    'so to get the link you have to find the link to the gap surface (OtherZonesurface)
                    'and then find the link from there to the adjacent zone (tempzone)

                    'Check if zonesurface's zone is linked to something or gap.
                    If zonesurface.buildingElement.ghost = -1 Then
                        ' Opaque surfaces never link groups. Only non-opaque surfaces pull the
                        ' neighbouring zone into this group.
                        If zonesurface.type <> TBD.SurfaceType.SurfaceTypeOpaque Then
                            ' Skips the zone this call came from. The -1 check in the callee would
                            ' also stop it, but this avoids the extra call.
                            If zonesurface.linkSurface.zone.name = whereFrom Then
                            Else
                                tempSurface = zonesurface.linkSurface
                                aZone = tempSurface.zone
                                AssignGroupT3D(aZone, curZone.name)
                                tempSurface.zone = aZone
                            End If
                        End If
                    Else

                        'if surface is part of a composite surface then dont do a big loop through all zones.
                        If zonesurface.buildingElement.name.Length >= 4 Then
                            ' The length check above keeps Substring in range, because And
                            ' evaluates both sides. The "pane" suffix match is case-sensitive.
                            If Not zonesurface.type = TBD.SurfaceType.SurfaceTypeOpaque And zonesurface.buildingElement.name.Substring(zonesurface.buildingElement.name.Length - 4) = "pane" Then
                                If zonesurface.linkSurface.zone.name = whereFrom Then
                                Else
                                    tempSurface = zonesurface.linkSurface
                                    aZone = tempSurface.zone
                                    AssignGroupT3D(aZone, curZone.name)
                                    tempSurface.zone = aZone
                                End If
                            End If
                            ' transElements holds the T3D transparent flag keyed by element GUID.
                            ' Elements missing from it never create a link here.
                            If t3dSplit.transElements.ContainsKey(zonesurface.buildingElement.GUID) Then
                                If Not zonesurface.type = TBD.SurfaceType.SurfaceTypeOpaque And t3dSplit.transElements.Item(zonesurface.buildingElement.GUID) Then
                                    If zonesurface.linkSurface.zone.name = whereFrom Then
                                    Else
                                        tempSurface = zonesurface.linkSurface
                                        aZone = tempSurface.zone
                                        AssignGroupT3D(aZone, curZone.name)
                                        tempSurface.zone = aZone
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                sIndex = sIndex + 1
            Loop
        End If
    End Sub

	Public Overrides Function ValidatePage() As Boolean

		Dim result As Boolean = True

        Select Case theApp.wzdType
            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.Daylighting
                ' The list is rebuilt on every validation, in top-level node order (Include1..N).
                theApp.cbdmData.IncludedZonesGroup.Clear()

                For Each child In zonesModel.Nodes

                    If TypeOf child.Tag Is IncludeExcludeNode Then
                        Dim ien As IncludeExcludeNode = child.Tag
                        If ien.IsIncluded Then

                            'Create a new top level of included nodes
                            Dim guidArray As New List(Of System.Guid)
                            ' GUIDs come from zoneNodeCollection, not from the visible child
                            ' nodes, so the text filter does not change what is saved.
                            For Each kvp As KeyValuePair(Of Guid, ZoneNode) In ien.zoneNodeCollection
                                guidArray.Add(kvp.Key)
                            Next
                            Dim iZones As New IncludeZones With {.includedZonesGuids = guidArray}
                            theApp.cbdmData.IncludedZonesGroup.Add(iZones)

                        End If
                    End If

                Next

                Dim totalZones As Integer = 0
                For Each g As IncludeZones In theApp.cbdmData.IncludedZonesGroup
                    totalZones += g.includedZonesGuids.Count
                Next
                If totalZones = 0 Then
                    MessageBox.Show("At least 1 zone must be included for the calculation to continue.", "No Zones", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    result = False
                End If

            Case TasPeerWCFComm.TasPeerWCFComm.WorkType.Solar
                theApp.daylightModel.IncludedZonesGroup.Clear()

                For Each child In zonesModel.Nodes

                    If TypeOf child.Tag Is IncludeExcludeNode Then
                        Dim ien As IncludeExcludeNode = child.Tag
                        If ien.IsIncluded Then

                            'Create a new top level of included nodes
                            Dim guidArray As New List(Of System.Guid)
                            For Each kvp As KeyValuePair(Of Guid, ZoneNode) In ien.zoneNodeCollection
                                guidArray.Add(kvp.Key)
                            Next
                            Dim iZones As New IncludeZones With {.includedZonesGuids = guidArray}
                            theApp.daylightModel.IncludedZonesGroup.Add(iZones)

                        End If
                    End If

                Next
        End Select

        Return result

    End Function

    Private Sub txtFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter.TextChanged
        fillUpTable(filterUsingString(txtFilter.Text))

    End Sub

    ''' <summary>
    ''' Returns a Collection of KeyValuePair(Of Guid, ZoneNode), which fillUpTable enumerates as
    ''' that type.
    ''' </summary>
    Public Function filterUsingString(ByVal str As String) As Microsoft.VisualBasic.Collection
		'get the predicates that are matching our string
        Dim tempstr As String = str
        Dim foundZoneNodes As New Collection

		'take the string and go through the list of zones, if the zone name is like our string then filter out the zones in colFoundZones
		For Each zone In colZoneNodes
            ' Regex.Escape turns the filter into a literal, case-insensitive substring match. An
            ' empty filter matches every zone.
            Dim reg As New System.Text.RegularExpressions.Regex(System.Text.RegularExpressions.Regex.Escape(tempstr), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If reg.IsMatch(zone.Value.zoneName.ToString) Then foundZoneNodes.Add(zone)
		Next

		Return foundZoneNodes

	End Function

	''' <summary>
	''' Rebuilds the visible children of the include nodes and Exclude, placing each zone under the
	''' include node whose zoneNodeCollection holds it, else by its isIncluded flag.
	''' No zoneNodeCollection is touched.
	''' </summary>
	Public Sub fillUpTable(ByVal foundZoneNodes As Collection)
		'fill up the table with foundZones.

        Dim tempInclude As IncludeExcludeNode = TryCast(colIncludeExclude.Item("Include1"), IncludeExcludeNode) 'assume it's the root one
        Dim tempExclude As IncludeExcludeNode = TryCast(colIncludeExclude.Item("Exclude"), IncludeExcludeNode) 'assume it's the root one

        'first need to clear the nodes of include and exclude nodes

        For Each n As IncludeExcludeNode In colIncludeExclude
            If n.IsIncluded Then n.Nodes.Clear()
        Next
        tempExclude.Nodes.Clear()

        For Each kvp As KeyValuePair(Of Guid, ZoneNode) In foundZoneNodes
            Dim target As IncludeExcludeNode = Nothing
            For Each n As IncludeExcludeNode In colIncludeExclude
                If n.IsIncluded AndAlso n.zoneNodeCollection.ContainsKey(kvp.Key) Then target = n
            Next
            If target IsNot Nothing Then
                target.Nodes.Add(kvp.Value)
            ElseIf kvp.Value.isIncluded Then
                tempInclude.Nodes.Add(kvp.Value)
            Else
                tempExclude.Nodes.Add(kvp.Value)
            End If
        Next

    End Sub

    Private Sub TreeViewAdv1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub tbFromT3D_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dt3d As TAS3D.T3DDocument = Nothing
        Try


            Dim FileOpenDlg As New System.Windows.Forms.OpenFileDialog

            FileOpenDlg.Filter = "t3d files (*.t3d)|*.t3d"

            If FileOpenDlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return

            dt3d = New TAS3D.T3DDocument

            If Not dt3d.Open(FileOpenDlg.FileName) Then
                MessageBox.Show("Failed to open t3d")
                System.Runtime.InteropServices.Marshal.ReleaseComObject(dt3d)
                dt3d = Nothing
                Return
            End If


            'this also needs to update the selection group
            Dim l As New List(Of String)
            Dim aZone As TAS3D.Zone
            Dim aInteger As Integer = 1
            ' T3D zones are one-based here, while CBDM calcs below are zero-based.
            Do Until dt3d.Building.GetZone(aInteger) Is Nothing
                aZone = dt3d.Building.GetZone(aInteger)
                l.Add(aZone.GUID)
                aInteger += 1
            Loop


            Dim curCbdmData As TAS3D.IWrCBDM_Data = Nothing
            Dim guidstrings As New List(Of System.Guid)
            If dt3d.GetCBDMData(0) IsNot Nothing Then
                curCbdmData = dt3d.GetCBDMData(0)
                Dim iIndex As Integer = 0
                Do Until curCbdmData.GetCBDM_Calc(iIndex) Is Nothing
                    For Each zName In l
                        ' A zone is included if any calc has a result for it. guidstrings removes
                        ' repeats across calcs.
                        If curCbdmData.GetCBDM_Calc(iIndex).GetCBDMResult(zName) IsNot Nothing Then 'zone exists in results
                            Dim g As Guid = New Guid(zName)
                            If Not guidstrings.Contains(g) Then
                                guidstrings.Add(g)
                            End If
                        End If
                    Next


                    iIndex += 1
                Loop
            End If

            ' With no results found, the selection is left unchanged.
            If guidstrings.Count <= 0 Then
                Return
            End If

            For Each g In guidstrings
                selectionHelper.IncludeZoneByGUID(g)
            Next

            System.Runtime.InteropServices.Marshal.ReleaseComObject(dt3d)
            dt3d = Nothing


        Catch ex As Exception
            MessageBox.Show(ex.Message)

        Finally
            If dt3d IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(dt3d)
            End If
        End Try

    End Sub

    Private Sub tbExportList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExportList.Click
        Try
            Dim SaveFileDialog As New System.Windows.Forms.SaveFileDialog

            SaveFileDialog.Filter = "text document (*.txt)|*.txt"

            If SaveFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Return

            ' WriteAllText overwrites an existing file.
            Dim s As String = selectionHelper.ExportZoneList()
            System.IO.File.WriteAllText(SaveFileDialog.FileName, s)

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub

    Private Sub tbImportList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImportList.Click
        Try
            Dim OpenFileDialog As New System.Windows.Forms.OpenFileDialog

            OpenFileDialog.Filter = "text files (*.txt)|*.txt"

            If OpenFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Return

            Dim s() As String = System.IO.File.ReadAllLines(OpenFileDialog.FileName)
            selectionHelper.ImportZoneList(s)

        Catch ex As InvalidFormatException
            MessageBox.Show("This file does not appear to be in the correct format.", "Import Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub
End Class
