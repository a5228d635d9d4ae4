' Runs the zone-assignment and run stages of the baseline lighting wizard: the constructor
' localizes every page, a tree of ZoneNode items lists lighting groups with their zones, and
' right-click menus change a zone's space type or lighted flag. A change to a zone is copied to
' every tree node that shows it, found through dictZones, and then summarised into each parent
' group's node, found through dictGroups, so a group shows a value only when all its children
' agree. Run checks that there is something to adjust, disables the form and gives the project to
' a BackgroundWorker. That worker applies baseline lighting to the .tbd files of the four baseline
' orientations, and its progress events add rows to the output list. A second worker loads source
' data from the imported file and advances the loading bar.
#Region "Imports"

Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports EDSL.Controls.Tree
Imports NPOData
Imports vb = Microsoft.VisualBasic

#End Region

Partial Public Class frmLightingWzd
    Inherits Form

#Region "Fields"

    ''' <summary>
    ''' Tree model that holds the ZoneNode items shown in tvaZones.
    ''' </summary>
    Private ReadOnly zoneModelField As New TreeModel
    ''' <summary>
    ''' Maps each lighting group to its single tree node, so MatchChildNodes can write the group's
    ''' summary values.
    ''' </summary>
    Private ReadOnly dictGroups As New Dictionary(Of LightingZoneGroup, ZoneNode)
    ''' <summary>
    ''' A zone can sit under several groups, so it maps to a list of nodes, and every one of them is
    ''' refreshed together by UpdateRelatedNodes.
    ''' </summary>
    Private ReadOnly dictZones As New Dictionary(Of LightingZone, List(Of ZoneNode))
    Private ReadOnly rm As Resources.ResourceManager = My.Resources.ResourceManager

#End Region

#Region "Ctors"

    ''' <summary>
    ''' Sets the UI culture before InitializeComponent so the designer's resources and the
    ''' rm.GetString calls below both resolve in the language returned by OurLanguage.
    ''' </summary>
    Public Sub New()

        Threading.Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())
        InitializeComponent()

        WizardWelcomePage1.Description = rm.GetString("STR_ThisWizardWillGuideYouThroughEtcLightingEtc")
        WizardWelcomePage1.Title = rm.GetString("LBL_BaselineLightingWizard")

        WizardPageBase4.Description = rm.GetString("STR_UpdatesToTheSourceTBDAreBeingImportedToTheProject")
        WizardPageBase4.Title = rm.GetString("LBL_ImportingTBDFile")
        Label1.Text = rm.GetString("STR_TBDFilePath")

        WizardPageBase1.Description = rm.GetString("STR_ChooseBetweenTheBuildingAreaMethodEtc")
        WizardPageBase1.Title = rm.GetString("LBL_SelectLightingMethod")
        chkProRata.Text = rm.GetString("STR_ProRataTheLPDBasedOnLightingProfileInTheProposedBuilding")
        rbnSpaceBySpace.Text = rm.GetString("LBL_SpaceBySpaceMethod")
        rbnBuildingArea.Text = rm.GetString("LBL_BuildingAreaMethod")

        WizardPageBase2.Description = rm.GetString("LBL_SelectLightingZonesSpaceTypesOrBuildingType")
        WizardPageBase2.Title = rm.GetString("LBL_LightingZones")
        tcName.Header = rm.GetString("LBL_Name")
        tcType.Header = rm.GetString("LBL_Type")
        tcLighted.Header = rm.GetString("STR_Lighted")

        WizardPageBase3.Description = rm.GetString("LBL_ClickRunToAdjustTheBaselineLightingGain")
        WizardPageBase3.Title = rm.GetString("LBL_AdjustBaselineLightingGain")
        btnRun.Text = rm.GetString("LBL_Run")
        colTask.Text = rm.GetString("LBL_Task")

        miSetLighted.Text = rm.GetString("LBL_SetAsLightedArea")
        miSetUnlighted.Text = rm.GetString("LBL_SetAsUnlightedArea")

        ' update the hard-coded text
        Me.Text = rm.GetString("LBL_BaselineLightingWizard")

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Each space-type menu item carries its integer space type in Tag; items without a Tag are
    ''' ignored. A selected group applies the type to every child zone, and a selected zone applies
    ''' it only to itself.
    ''' </summary>
    Private Sub mnuSpaceType_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles mnuSpaceType.ItemClicked
        Dim zn As ZoneNode
        Dim spaceTypeInt As Integer
        If e.ClickedItem.Tag IsNot Nothing Then
            For Each tn As TreeNodeAdv In tvaZones.SelectedNodes
                zn = CType(tn.Tag, ZoneNode)
                If zn.IsGroup Then
                    spaceTypeInt = CInt(e.ClickedItem.Tag)
                    For Each child As Node In zn.Nodes
                        Dim childZone As LightingZone = CType(CType(child, ZoneNode).Tag, LightingZone)
                        childZone.SpaceType.SetSpaceTypeInt(spaceTypeInt)
                        UpdateRelatedNodes(childZone)
                    Next
                Else
                    Dim lz As LightingZone = CType(zn.Tag, LightingZone)
                    Dim selectedType As Integer = CInt(e.ClickedItem.Tag)
                    lz.SpaceType.SetSpaceTypeInt(selectedType)
                    UpdateRelatedNodes(lz)
                End If
            Next
            ' Node values are changed in place, so the tree is redrawn once after all selected
            ' nodes are processed.
            tvaZones.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Copies a zone's lighted flag, as localized Yes/No text, and its space type wrapper to every
    ''' node that displays the zone. It then recomputes the summaries of the zone's parent groups,
    ''' once for each such node.
    ''' </summary>
    Private Sub UpdateRelatedNodes(lz As LightingZone)
        Dim nodes As List(Of ZoneNode)
        If dictZones.ContainsKey(lz) Then
            nodes = dictZones(lz)
            For Each zn As ZoneNode In nodes
                If lz.LightedArea Then
                    zn.Lighted = rm.GetString("LBL_Yes")
                Else
                    zn.Lighted = rm.GetString("LBL_No")
                End If
                zn.SpaceType = lz.SpaceType
                UpdateParentNodes(lz)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets a group node's Lighted text and space type to the common value of its child zones. For
    ''' example, children lighted True, True, False leave lightedMatch False, so the group shows
    ''' blank text. If all children share space type 5, the group gets 5; if they differ, it gets 0.
    ''' </summary>
    Private Sub MatchChildNodes(lzg As LightingZoneGroup)
        Dim isFirst As Boolean = True
        Dim firstLighted As Boolean = False
        Dim lightedMatch As Boolean = True
        Dim firstSpaceType As SpaceTypeWrapper = Nothing
        Dim spaceTypeMatch As Boolean = True
        ' Each child is compared with the first child only; the first child's values are the
        ' reference.
        For Each lz As LightingZone In lzg.ChildZones
            If isFirst Then
                firstLighted = lz.LightedArea
                firstSpaceType = lz.SpaceType
                isFirst = False
            Else
                If lightedMatch AndAlso lz.LightedArea <> firstLighted Then
                    lightedMatch = False
                End If
                ' When the first child has no space type wrapper, the type comparison is skipped
                ' and spaceTypeMatch stays True.
                If firstSpaceType IsNot Nothing Then
                    If spaceTypeMatch AndAlso lz.SpaceType.GetSpaceTypeInt() <> firstSpaceType.GetSpaceTypeInt() Then
                        spaceTypeMatch = False
                    End If
                End If
            End If
            ' Once both flags are False, no later child can change the result, so the scan stops
            ' early.
            If Not lightedMatch AndAlso Not spaceTypeMatch Then
                Exit For
            End If
        Next
        ' The summary is written to the group node's own SpaceType. For a group, that is a private
        ' LightingZone created by ZoneNode, so the child zones are not touched.
        If dictGroups.ContainsKey(lzg) Then
            Dim groupNode As ZoneNode = dictGroups(lzg)
            If lightedMatch Then
                If firstLighted Then
                    groupNode.Lighted = rm.GetString("LBL_Yes")
                Else
                    groupNode.Lighted = rm.GetString("LBL_No")
                End If
            Else
                ' Mixed lighted states leave the column empty instead of Yes or No.
                groupNode.Lighted = ""
            End If
            If spaceTypeMatch Then
                groupNode.SpaceType.SetSpaceTypeInt(firstSpaceType.GetSpaceTypeInt())
                Return
            End If
            ' Reached only when the child space types differ.
            groupNode.SpaceType.SetSpaceTypeInt(0)
        End If
    End Sub

    Private Sub UpdateParentNodes(lz As LightingZone)
        For Each lzg As LightingZoneGroup In lz.ParentGroups
            MatchChildNodes(lzg)
        Next
    End Sub

    ''' <summary>
    ''' A right click opens the lighted/unlighted menu under the building area method, and the
    ''' space-type menu under any other method.
    ''' </summary>
    Private Sub tvaZones_MouseClick(sender As Object, e As MouseEventArgs) Handles tvaZones.MouseClick
        If e.Button = MouseButtons.Right Then
            If My.Forms.frmMain.myProject.WzdLighting.Method = LightingMethod.BuildingAreaMethod Then
                mnuLightedArea.Show(tvaZones, e.Location)
                Return
            End If
            mnuSpaceType.Show(tvaZones, e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Validates before starting the worker. The building area method needs an assigned building
    ''' type; any other method needs at least one zone with an assigned space type.
    ''' </summary>
    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        If My.Forms.frmMain.myProject.WzdLighting.Method = LightingMethod.BuildingAreaMethod Then
            If My.Forms.frmMain.myProject.WzdLighting.Building.BuildingType = LightingBuildingType.Unassigned Then
                MsgBox(rm.GetString("LBL_BuildingTypeSetToUnassignedNoAdjustmentsCanBeMade"), MsgBoxStyle.OkOnly)
                Return
            End If
        Else
            Dim allUnassigned As Boolean = True
            For Each lz As LightingZone In My.Forms.frmMain.myProject.WzdLighting.Zones
                If lz.SpaceType.isAssigned() Then
                    allUnassigned = False
                    Exit For
                End If
            Next
            If allUnassigned Then
                MsgBox(rm.GetString("LBL_AllZonesSetToUnassignedNoAdjustmentsCanBeMade"), MsgBoxStyle.OkOnly)
                Return
            End If
        End If
        ' The form stays disabled until bgw_RunWorkerCompleted. The first output row is added here
        ' so the progress handler always has a previous row to tick.
        Me.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        lstOutput.Items.Clear()
        lstOutput.Items.Add(New ListViewItem(rm.GetString("LBL_StartingProcess"), "line"))
        bgw.RunWorkerAsync(My.Forms.frmMain.myProject)
    End Sub

    Private Sub chkProRata_CheckedChanged(sender As Object, e As EventArgs) Handles chkProRata.CheckedChanged
        My.Forms.frmMain.myProject.WzdLighting.bProRata = chkProRata.Checked
    End Sub

    ''' <summary>
    ''' Worker-thread handler; it must not touch controls, so progress goes through ReportProgress.
    ''' </summary>
    Private Sub bgw_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgw.DoWork
        ' The worker thread has its own culture, so it is set again for any resource text read
        ' during the update.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())
        Dim proj As Project = CType(e.Argument, Project)
        ' The four baselines are processed in order 0, 90, 180, 270. EndsWith is case-sensitive
        ' here, so only names ending in lowercase ".tbd" are processed.
        For Each fd As FileDetails In proj.Baseline0Files
            If fd.FileName.EndsWith(".tbd") Then
                ' The progress value carries the orientation in degrees, not a percentage. It is
                ' reported before the file is processed, so the new row names the file now being
                ' updated.
                bgw.ReportProgress(0)
                proj.WzdLighting.SetBaselineLighting(fd)
            End If
        Next
        For Each fd As FileDetails In proj.Baseline90Files
            If fd.FileName.EndsWith(".tbd") Then
                bgw.ReportProgress(90)
                proj.WzdLighting.SetBaselineLighting(fd)
            End If
        Next
        For Each fd As FileDetails In proj.Baseline180Files
            If fd.FileName.EndsWith(".tbd") Then
                bgw.ReportProgress(180)
                proj.WzdLighting.SetBaselineLighting(fd)
            End If
        Next
        For Each fd As FileDetails In proj.Baseline270Files
            If fd.FileName.EndsWith(".tbd") Then
                bgw.ReportProgress(270)
                proj.WzdLighting.SetBaselineLighting(fd)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks the previous row as finished and adds a row for the orientation in
    ''' e.ProgressPercentage, such as 90 for the Baseline90Files.
    ''' </summary>
    Private Sub bgw_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bgw.ProgressChanged
        lstOutput.Items(lstOutput.Items.Count - 1).ImageKey = "tick"
        lstOutput.Items.Add(New ListViewItem(FmtStr("FMT_UpdatingBaselineNumDegTBDFile", e.ProgressPercentage.ToString()), "line"))
    End Sub

    ''' <summary>
    ''' Ticks the last row, whether the run failed or not, then reports the outcome and closes the
    ''' wizard. frmMain is re-enabled here.
    ''' </summary>
    Private Sub bgw_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgw.RunWorkerCompleted
        lstOutput.Items(lstOutput.Items.Count - 1).ImageKey = "tick"
        Cursor.Current = Cursors.Default
        If e.Error IsNot Nothing Then
            MsgBox(e.Error.Message, MsgBoxStyle.Critical, rm.GetString("LBL_LightingWizard"))
        Else
            MsgBox(rm.GetString("STR_LightingAdjustmentsComplete"), MsgBoxStyle.Information, rm.GetString("LBL_LightingWizard"))
        End If
        ' Clears the rows after the message box is dismissed, so the user sees the final list
        ' while reading the result.
        lstOutput.Items.Clear()
        My.Forms.frmMain.Enabled = True
        Me.Enabled = True ' Mono drops Close on a disabled form
        Close()
    End Sub

    ''' <summary>
    ''' e.Argument is read by index: item 1 is the FileDetails and item 2 is the Project. The worker
    ''' is passed to LoadSourceData so the loader can report progress on it.
    ''' </summary>
    Private Sub bgwImport_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgwImport.DoWork
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())
        Dim fd As FileDetails = CType(e.Argument(1), FileDetails)
        ' A False return from LoadSourceData is turned into the result -1. The completion handler
        ' closes the wizard on that value without a message.
        If Not CType(e.Argument(2), Project).WzdLighting.LoadSourceData(fd, bgwImport) Then
            e.Result = -1
            Return
        End If
        e.Result = 0
    End Sub

    ''' <summary>
    ''' On an exception the error is shown and the wizard closes. On the result -1 it closes
    ''' silently; otherwise the import page shows completion and the form is enabled again.
    ''' </summary>
    Private Sub bgwImport_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgwImport.RunWorkerCompleted
        Me.Cursor = Cursors.Default
        If e.Error IsNot Nothing Then
            MsgBox(e.Error.Message, MsgBoxStyle.Critical, rm.GetString("LBL_LightingWizard"))
            Me.Enabled = True ' Mono drops Close on a disabled form
            Close()
            Return
        End If
        If e.Result = -1 Then
            Close()
            Return
        End If
        txtProg.Text = rm.GetString("LBL_ImportComplete")
        prgLoading.Value = prgLoading.Maximum
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Each report moves the bar one step, whatever its percentage, and shows the text passed as
    ''' UserState.
    ''' </summary>
    Private Sub bgwImport_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bgwImport.ProgressChanged
        prgLoading.Value += 1
        txtProg.Text = CStr(e.UserState)
    End Sub

    ''' <summary>
    ''' Sorts the children of each top-level item by the clicked column: 0 is Name, 1 is Type and 2
    ''' is Lighted, using natural string order. An unsorted or ascending column sorts ascending and
    ''' is then marked Descending, so the next click reverses the order. Only one level below each
    ''' root item is reordered.
    ''' </summary>
    Private Sub tvaZones_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaZones.ColumnClicked
        Try
            Dim tva As TreeViewAdv = CType(sender, TreeViewAdv)
            For i As Integer = 0 To tva.Root.Children.Count - 1
                ' The tree item's Tag holds the model Node whose Nodes collection is reordered.
                Dim parentNode As Node = CType(tva.Root.Children(i).Tag, Node)
                Dim sorted As IOrderedEnumerable(Of Node) = Nothing
                Select Case e.Column.SortOrder
                    Case SortOrder.None, SortOrder.Ascending
                        Select Case e.Column.Index
                            Case 0
                                sorted = parentNode.Nodes.OrderBy(Function(n As Node) CType(n, ZoneNode).Name, New NaturalStringComparer())
                            Case 1
                                sorted = parentNode.Nodes.OrderBy(Function(n As Node) CType(n, ZoneNode).Type, New NaturalStringComparer())
                            Case 2
                                sorted = parentNode.Nodes.OrderBy(Function(n As Node) CType(n, ZoneNode).Lighted, New NaturalStringComparer())
                        End Select
                    Case SortOrder.Descending
                        Select Case e.Column.Index
                            Case 0
                                sorted = parentNode.Nodes.OrderByDescending(Function(n As Node) CType(n, ZoneNode).Name, New NaturalStringComparer())
                            Case 1
                                sorted = parentNode.Nodes.OrderByDescending(Function(n As Node) CType(n, ZoneNode).Type, New NaturalStringComparer())
                            Case 2
                                sorted = parentNode.Nodes.OrderByDescending(Function(n As Node) CType(n, ZoneNode).Lighted, New NaturalStringComparer())
                        End Select
                End Select
                ' OrderBy buffers every child when enumeration begins, so removing each child and
                ' adding it back at the end leaves the children in sorted order.
                For Each child As Node In sorted
                    Dim zn As ZoneNode = CType(child, ZoneNode)
                    parentNode.Nodes.Remove(zn)
                    parentNode.Nodes.Add(zn)
                Next
            Next
            ' Flips the column's mark so the next click sorts the other way.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select
            tva.Update()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The selected ComboItem's EnumValue is stored as the wizard's regulation year.
    ''' </summary>
    Private Sub cmbRegulation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRegulation.SelectedIndexChanged
        Dim item As ComboItem = CType(cmbRegulation.Items(cmbRegulation.SelectedIndex), ComboItem)
        My.Forms.frmMain.myProject.WzdLighting.RegYear = CType(item.EnumValue, regYear)
    End Sub

#End Region

#Region "Nested Types"

    <System.Runtime.InteropServices.ComVisibleAttribute(False)>
    Partial Private Class ZoneNode
        Inherits Node

        Private nameField As String
        Private lightedField As String
        Private isGroupField As Boolean
        ''' <summary>
        ''' For group nodes, lightZone keeps its freshly created instance. It holds the group's
        ''' summary space type, which is written by MatchChildNodes and by the Type getter.
        ''' </summary>
        Private lightGroup As New LightingZoneGroup
        Private lightZone As New LightingZone
        Private rm As Resources.ResourceManager = My.Resources.ResourceManager

        ''' <summary>
        ''' Leaves lightZone at its fresh instance, and Lighted starts as localized No.
        ''' </summary>
        Public Sub New(_name As String, _isGroup As Boolean, _lightGroup As LightingZoneGroup)
            nameField = _name
            isGroupField = _isGroup
            lightGroup = _lightGroup
            lightedField = rm.GetString("LBL_No")
        End Sub

        Public Sub New(_name As String, _isGroup As Boolean, _lightGroup As LightingZoneGroup, _lightZone As LightingZone)
            nameField = _name
            isGroupField = _isGroup
            lightGroup = _lightGroup
            ' A group node ignores _lightZone and keeps its own summary zone.
            If Not _isGroup Then lightZone = _lightZone
            lightedField = rm.GetString("LBL_No")
        End Sub

#Region "Properties"

        Public ReadOnly Property Name As String
            Get
                Return nameField
            End Get
        End Property

        ''' <summary>
        ''' For a group, reading Type also recomputes the group's summary for the current regulation
        ''' year. The first child's type is copied, and any child that differs from that first child
        ''' sets Various.
        ''' </summary>
        Public ReadOnly Property Type As String
            Get
                Dim spacename As String = ""
                Dim previousValue As Integer = Integer.MinValue
                If isGroupField AndAlso lightGroup IsNot Nothing Then
                    For Each lz In lightGroup.ChildZones
                        Select Case Project.globalRegYear
                            Case regYear.reg2007 '2007
                                If previousValue = Integer.MinValue Then 'first time through
                                    previousValue = lz.SpaceType.spaceType2007
                                    lightZone.SpaceType.spaceType2007 = previousValue
                                ElseIf previousValue = lz.SpaceType.spaceType2007 Then 'continuing
                                    'Do nothing
                                Else 'changed, therefore, multiple selected
                                    ' previousValue keeps the first child's type, so children A,
                                    ' B, A give Various at B. The third child matches A and leaves
                                    ' Various in place.
                                    lightZone.SpaceType.spaceType2007 = LightingSpaceType.Various
                                End If
                            Case regYear.reg2010 '2010
                                If previousValue = Integer.MinValue Then 'first time through
                                    previousValue = lz.SpaceType.spaceType2010
                                    lightZone.SpaceType.spaceType2010 = previousValue
                                ElseIf previousValue = lz.SpaceType.spaceType2010 Then 'continuing
                                    'Do nothing
                                Else 'changed, therefore, multiple selected
                                    lightZone.SpaceType.spaceType2010 = LightingSpaceType2010.Various
                                End If
                            Case regYear.reg2013 '2013
                                If previousValue = Integer.MinValue Then 'first time through
                                    previousValue = lz.SpaceType.spaceType2013
                                    lightZone.SpaceType.spaceType2013 = previousValue
                                ElseIf previousValue = lz.SpaceType.spaceType2013 Then 'continuing
                                    'Do nothing
                                Else 'changed, therefore, multiple selected
                                    lightZone.SpaceType.spaceType2013 = LightingSpaceType2013.Various
                                End If
                            Case regYear.reg2016 '2016
                                If previousValue = Integer.MinValue Then 'first time through
                                    previousValue = lz.SpaceType.spaceType2016
                                    lightZone.SpaceType.spaceType2016 = previousValue
                                ElseIf previousValue = lz.SpaceType.spaceType2016 Then 'continuing
                                    'Do nothing
                                Else 'changed, therefore, multiple selected
                                    lightZone.SpaceType.spaceType2016 = LightingSpaceType2016AppendixGTable3_7.Various
                                End If
                        End Select
                    Next
                End If
                ' A zone node shows its own zone's type. A regulation year not listed here returns
                ' an empty string.
                Select Case Project.globalRegYear
                    Case regYear.reg2007 '2007
                        spacename = lightZone.SpaceType.spaceType2007.ToString
                    Case regYear.reg2010 '2010
                        spacename = lightZone.SpaceType.spaceType2010.ToString
                    Case regYear.reg2013 '2013
                        spacename = lightZone.SpaceType.spaceType2013.ToString
                    Case regYear.reg2016 '2016
                        ' 2016 names come from the first item of the LightingEnums table entry,
                        ' not from the enum name.
                        spacename = LightingEnums.LightingSpaceType2016AppendixGTable3_7LPD(lightZone.SpaceType.spaceType2016, 0).Item1
                End Select

                Return spacename
            End Get
        End Property

        Public Property Lighted As String
            Get
                Return lightedField
            End Get
            Set(value As String)
                lightedField = value
            End Set
        End Property

        Public ReadOnly Property IsGroup As Boolean
            Get
                Return isGroupField
            End Get
        End Property

        ''' <summary>
        ''' Exposes lightZone's wrapper directly. For a zone node built with its zone, this is the
        ''' zone's own space type.
        ''' </summary>
        Public Property SpaceType As SpaceTypeWrapper
            Get
                Return lightZone.SpaceType
            End Get

            Set(value As SpaceTypeWrapper)
                lightZone.SpaceType = value
            End Set
        End Property

        ''' <summary>
        ''' Only 2010 formats the room cavity height through TasConverter; 2007 shows N/A and the
        ''' other years show a dash.
        ''' </summary>
        Public Property RCH As String
            Get
                Dim rchText As String = "-"
                Select Case Project.globalRegYear
                    Case regYear.reg2007 '2007
                        rchText = "N/A" 'we don't support 9.0 modeling
                    Case regYear.reg2010 '2010
                        Dim objTasConverter As New TasConv.TasConverter
                        rchText = objTasConverter.GetStringByValue(lightZone.SpaceType.RoomCavityHeight, 12, 0, -1)
                End Select
                Return rchText
            End Get
            Set(value As String)
                ' The setter converts the text on every year, not just 2010.
                Dim objTasConverter As New TasConv.TasConverter
                ' A group passes the parsed height to every child zone. The group's own summary
                ' zone is also updated on the last line.
                If isGroupField AndAlso lightGroup IsNot Nothing Then
                    For Each lz In lightGroup.ChildZones
                        lz.SpaceType.RoomCavityHeight = objTasConverter.GetValueByString(value, 12, -1, 0)
                    Next
                End If
                lightZone.SpaceType.RoomCavityHeight = objTasConverter.GetValueByString(value, 12, -1, 0)
            End Set
        End Property

#End Region

    End Class

#End Region

End Class
