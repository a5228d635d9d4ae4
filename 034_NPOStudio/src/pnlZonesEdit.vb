' Edits the space type, zone category and building area type of one or more selected zones at the
' same time. SetSelection stores the zone collection and rebuilds the three combo boxes through
' ClearForm. It then fills them through InitializeForm and CheckSetCombo while bInit keeps the
' change handlers from acting. When the zones disagree on a property, that combo gets a plain
' string item from the "LBL_Multi" resource, and picking a real item later removes it. Apply
' writes each combo that holds a real item to every selected zone between BeginChange and
' EndChange on the project's os object, then updates the parent's undo and redo buttons.
Imports System.Globalization
Public Class pnlZonesEdit
    ''' <summary>
    ''' Typed as Object and used late-bound: btnApply_Click reads btnUndo and btnRedo from it, so
    ''' the parent passed to New must expose those members.
    ''' </summary>
    Public myParent As Object
    ''' <summary>
    ''' Set while SetSelection rebuilds and fills the combos, so the SelectedIndexChanged handlers
    ''' return early instead of removing the multi-value item that CheckSetCombo has just added.
    ''' </summary>
    Private bInit As Boolean = False
    ''' <summary>
    ''' True only during the first pass of InitializeForm, which tells CheckSetCombo whether to
    ''' select the zone's value or compare against what an earlier zone selected.
    ''' </summary>
    Private bFirstZone As Boolean = False
    Private selZones As Collections.ObjectModel.Collection(Of NPOData.Zone)
    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New(par As Object)
        ' The UI culture is set before InitializeComponent so that designer resources and the
        ' rm.GetString lookups below use the language returned by OurLanguage.
        Threading.Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())
        InitializeComponent()
        myParent = par
        SetVisible(False)
        btnApply.Text = rm.GetString("LBL_Apply")
        lblZC.Text = rm.GetString("LBL_ZoneCategory")
        btnDiscardChanges.Text = rm.GetString("LBL_DiscardChanges")
    End Sub


    Public Sub SetSelection(ByVal zones As Collections.ObjectModel.Collection(Of NPOData.Zone))
        selZones = zones
        bInit = True
        ClearForm()
        ' With an empty selection the controls are hidden and Apply and Discard are disabled, so
        ' no handler runs over an empty collection.
        If selZones.Count = 0 Then
            SetVisible(False)
            Exit Sub
        Else
            SetVisible(True)
            InitializeForm()
        End If
        bInit = False
    End Sub

    Private Sub SetVisible(ByVal val As Boolean)
        lblST.Visible = val
        lblZC.Visible = val
        lblBAT.Visible = val
        cmbSpaceType.Visible = val
        cmbZoneCategory.Visible = val
        cmbBuildingAreaType.Visible = val
        btnApply.Enabled = val
        btnDiscardChanges.Enabled = val
    End Sub

    ''' <summary>
    ''' Rebuilding each list removes any leftover multi-value string and resets the selection.
    ''' CheckSetCombo compares the first ComboItem argument with the zone's property as an Integer,
    ''' and btnApply casts it back to the enum, so each number must equal the value of the enum
    ''' member on the same line.
    ''' </summary>
    Private Sub ClearForm()
        cmbSpaceType.Items.Clear()
        cmbSpaceType.Items.Add(New ComboItem(0, NPOData.Zone.SpaceTypeToString(NPOData.SpaceType.Ventilated)))
        cmbSpaceType.Items.Add(New ComboItem(1, NPOData.Zone.SpaceTypeToString(NPOData.SpaceType.Unconditioned)))
        cmbSpaceType.Items.Add(New ComboItem(2, NPOData.Zone.SpaceTypeToString(NPOData.SpaceType.Semiheated)))
        cmbSpaceType.Items.Add(New ComboItem(3, NPOData.Zone.SpaceTypeToString(NPOData.SpaceType.Conditioned)))

        cmbZoneCategory.Items.Clear()
        ' List order does not matter here, because matching is by EnumValue and not by index.
        cmbZoneCategory.Items.Add(New ComboItem(1, NPOData.Zone.ZoneCategoryToString(NPOData.ZoneCategory.NonResidential)))
        cmbZoneCategory.Items.Add(New ComboItem(0, NPOData.Zone.ZoneCategoryToString(NPOData.ZoneCategory.Residential)))

        cmbBuildingAreaType.Items.Clear()
        cmbBuildingAreaType.Items.Add(New ComboItem(0, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.GeneralBuildingAreaType)))
        cmbBuildingAreaType.Items.Add(New ComboItem(1, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.GroceryStore)))
        cmbBuildingAreaType.Items.Add(New ComboItem(2, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.HealthcareOutpatient)))
        cmbBuildingAreaType.Items.Add(New ComboItem(3, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.Hospital)))
        cmbBuildingAreaType.Items.Add(New ComboItem(4, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.HotelMotelLessThanOrEqualTo75Rooms)))
        cmbBuildingAreaType.Items.Add(New ComboItem(5, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.HotelMotelGreaterThan75Rooms)))
        cmbBuildingAreaType.Items.Add(New ComboItem(6, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.OfficeLessThanOrEqualTo5000Sqft)))
        cmbBuildingAreaType.Items.Add(New ComboItem(7, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.Office5000To50000Sqft)))
        cmbBuildingAreaType.Items.Add(New ComboItem(8, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.OfficeGreaterThan50000Sqft)))
        cmbBuildingAreaType.Items.Add(New ComboItem(9, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.RestaurantQuickService)))
        cmbBuildingAreaType.Items.Add(New ComboItem(10, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.RestaurantFullService)))
        cmbBuildingAreaType.Items.Add(New ComboItem(11, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.RetailStandAlone)))
        cmbBuildingAreaType.Items.Add(New ComboItem(12, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.RetailStripMall)))
        cmbBuildingAreaType.Items.Add(New ComboItem(13, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.SchoolPrimary)))
        cmbBuildingAreaType.Items.Add(New ComboItem(14, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.SchoolSecondaryUniversity)))
        cmbBuildingAreaType.Items.Add(New ComboItem(15, NPOData.Zone.BuildingAreaTypeToString(NPOData.BuildingAreaType.WarehouseNonRefrigerated)))
    End Sub

    ''' <summary>
    ''' Worked example: for two zones with SpaceType values matching items 3 and 0, the first pass
    ''' selects item 3. The second pass compares 3 with 0, adds the multi-value string and selects
    ''' it.
    ''' </summary>
    Public Sub InitializeForm()
        bFirstZone = True
        For Each selZone As NPOData.Zone In selZones
            CheckSetCombo(cmbSpaceType, selZone.SpaceType)
            CheckSetCombo(cmbZoneCategory, selZone.ZoneCategory)
            CheckSetCombo(cmbBuildingAreaType, selZone.BuildingAreaType)
            bFirstZone = False
        Next
    End Sub


    ''' <summary>
    ''' Picking a real item removes the multi-value string so it cannot be chosen again. The loop
    ''' finds it by type, since every other item is a ComboItem.
    ''' </summary>
    Private Sub cmbSpaceType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSpaceType.SelectedIndexChanged
        If bInit Then Exit Sub
        If cmbSpaceType.SelectedText = rm.GetString("LBL_Multi") Then Exit Sub
        Dim multistring As Object = Nothing
        For Each coditem As Object In cmbSpaceType.Items
            If (coditem.GetType() Is GetType(String)) Then
                multistring = coditem
                Exit For
            End If
        Next
        If (multistring IsNot Nothing) Then cmbSpaceType.Items.Remove(multistring)
    End Sub

    ''' <summary>
    ''' Same pattern as the space type handler, applied to the zone category list.
    ''' </summary>
    Private Sub cmbZoneCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbZoneCategory.SelectedIndexChanged
        If bInit Then Exit Sub
        If cmbZoneCategory.SelectedText = rm.GetString("LBL_Multi") Then Exit Sub
        Dim multistring As Object = Nothing
        For Each coditem As Object In cmbZoneCategory.Items
            If (coditem.GetType() Is GetType(String)) Then
                multistring = coditem
                Exit For
            End If
        Next
        If (multistring IsNot Nothing) Then cmbZoneCategory.Items.Remove(multistring)
    End Sub

    ''' <summary>
    ''' Same pattern again for the building area type list.
    ''' </summary>
    Private Sub cmbBuildingAreaType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBuildingAreaType.SelectedIndexChanged
        If bInit Then Exit Sub
        If cmbBuildingAreaType.SelectedText = rm.GetString("LBL_Multi") Then Exit Sub
        Dim multistring As Object = Nothing
        For Each coditem As Object In cmbBuildingAreaType.Items
            If (coditem.GetType() Is GetType(String)) Then
                multistring = coditem
                Exit For
            End If
        Next
        If (multistring IsNot Nothing) Then cmbBuildingAreaType.Items.Remove(multistring)
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ' An exception from BeginChange is caught and ignored, so the zones below are still
        ' updated.
        Try
            frmMain.myProject.os.BeginChange(rm.GetString("LBL_ZoneChanges"), selZones.ToArray)
        Catch ex As Exception
        End Try
        For Each selZone As NPOData.Zone In selZones
            ' A combo that shows the multi-value string or nothing leaves that property unchanged
            ' on each zone, so mixed values survive an Apply that touches only the other fields.
            If cmbSpaceType.SelectedItem IsNot Nothing AndAlso Not cmbSpaceType.SelectedItem.GetType Is GetType(String) Then selZone.SpaceType = CType(cmbSpaceType.SelectedItem.EnumValue, NPOData.SpaceType)
            If cmbZoneCategory.SelectedItem IsNot Nothing AndAlso Not cmbZoneCategory.SelectedItem.GetType Is GetType(String) Then selZone.ZoneCategory = CType(cmbZoneCategory.SelectedItem.EnumValue, NPOData.ZoneCategory)
            If cmbBuildingAreaType.SelectedItem IsNot Nothing AndAlso Not cmbBuildingAreaType.SelectedItem.GetType Is GetType(String) Then selZone.BuildingAreaType = CType(cmbBuildingAreaType.SelectedItem.EnumValue, NPOData.BuildingAreaType)
        Next
        ' Refreshes the zone tree so it shows the new property values.
        frmGeometryWzd.tvaZones.Refresh()
        Try
            ' Closes the change group opened by BeginChange, then syncs the parent's undo and redo
            ' buttons with the stack, ignoring any exception.
            frmMain.myProject.os.EndChange()
            myParent.btnUndo.Enabled = frmMain.myProject.os.CanUndo
            myParent.btnRedo.Enabled = frmMain.myProject.os.CanRedo
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnDiscardChanges_Click(sender As Object, e As EventArgs) Handles btnDiscardChanges.Click
        ' Reloads the combos from the zones' current properties. After an Apply these are the
        ' applied values, so this only reverts edits not yet applied.
        SetSelection(selZones)
    End Sub

    ''' <summary>
    ''' For the first zone, selects the item whose EnumValue equals enumVal. For later zones,
    ''' compares enumVal with the current real selection and switches to the multi-value string on a
    ''' mismatch.
    ''' </summary>
    Private Sub CheckSetCombo(ByVal cmb As ComboBox, ByVal enumVal As Integer)
        ' For the first zone, a value of -1 clears the selection, and no item has EnumValue -1, so
        ' the search below leaves the box empty.
        If enumVal = -1 AndAlso bFirstZone Then
            cmb.SelectedIndex = -1
        End If
        If cmb.SelectedIndex = -1 AndAlso bFirstZone Then
            For i As Integer = 0 To cmb.Items.Count - 1
                If (CType(cmb.Items(i), ComboItem).EnumValue = enumVal) Then
                    cmb.SelectedIndex = i
                    Exit For
                End If
            Next
            ' Only the first zone returns here. Later zones fall through to the comparison.
            Exit Sub
        Else
            ' Once the multi-value string is selected, SelectedItem is a String and later zones
            ' skip the comparison, so at most one such string is added.
            If cmb.SelectedItem Is Nothing OrElse Not cmb.SelectedItem.GetType Is GetType(String) Then
                Dim curVal As Integer = -1
                ' An empty box counts as -1. If the first zone had -1 and the next has 2, then -1
                ' differs from 2 and the multi-value string appears. If both have -1, the box
                ' stays empty.
                If cmb.SelectedItem IsNot Nothing Then curVal = cmb.SelectedItem.EnumValue
                If curVal <> enumVal Then
                    Dim s As String = rm.GetString("LBL_Multi")
                    cmb.Items.Add(s)
                    cmb.SelectedItem = s
                End If
            End If

        End If

    End Sub

End Class
